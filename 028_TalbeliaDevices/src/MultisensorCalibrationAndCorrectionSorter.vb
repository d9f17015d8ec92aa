' Orders calibration/correction entries in place. Null entries come first, then entries are
' ordered by group name and modality, then by anode and filter for X-ray only. Base entries come
' before corrections, and the label with group, compared ordinally, breaks the final tie. Each
' private helper compares one key and returns zero on a tie, so Compare falls through to the next
' key.
Imports Obdedex.LogWrapper
Imports Talbelia.Devices.AccuGold.Definitions

Public NotInheritable Class MultisensorCalibrationAndCorrectionSorter
    Private Shared ReadOnly Log As New Logger("Talbelia.Devices.MultisensorCalibrationAndCorrectionSorter")

    Private Sub New()
    End Sub

    Public Shared Sub Sort(unsortedList As List(Of MultisensorCalibrationAndCorrection))
        If unsortedList Is Nothing Then
            Throw New ArgumentNullException(NameOf(unsortedList))
        End If

        ' List.Sort is not stable, so the final label comparison is what fixes the order of
        ' otherwise equal entries.
        unsortedList.Sort(AddressOf Compare)
    End Sub

    Private Shared Function Compare(x As MultisensorCalibrationAndCorrection, y As MultisensorCalibrationAndCorrection) As Integer
        Dim result = CompareInstances(x, y)
        ' CompareInstances returns 0 both for two nulls and for two non-nulls; checking x here
        ' keeps the two-null case away from member access.
        If result <> 0 OrElse x Is Nothing Then
            Return result
        End If

        result = CompareGroup(x, y)
        If result <> 0 Then
            Return result
        End If

        result = CompareModality(x, y)
        If result <> 0 Then
            Return result
        End If

        ' Modality already compared equal here, so both entries are XRay when anode and filter are
        ' compared.
        If x.Modality = Modality.XRay Then
            result = CompareAnode(x, y)
            If result <> 0 Then
                Return result
            End If

            result = CompareFilter(x, y)
            If result <> 0 Then
                Return result
            End If
        End If

        result = CompareIsBase(x, y)
        If result <> 0 Then
            Return result
        End If

        Return String.Compare(x.LabelWithGroup, y.LabelWithGroup, StringComparison.Ordinal)
    End Function

    Private Shared Function CompareGroup(x As MultisensorCalibrationAndCorrection, y As MultisensorCalibrationAndCorrection) As Integer
        ' A missing group name sorts like an empty one, ahead of any non-empty group; this
        ' comparison is culture-sensitive, unlike the ordinal label comparison.
        Dim groupX = If(x.GroupName, "")
        Dim groupY = If(y.GroupName, "")
        Return groupX.CompareTo(groupY)
    End Function

    Private Shared Function CompareInstances(x As MultisensorCalibrationAndCorrection, y As MultisensorCalibrationAndCorrection) As Integer
        If x Is Nothing Then
            If y Is Nothing Then
                Return 0
            End If
            Return -1
        End If
        If y Is Nothing Then
            Return 1
        End If
        Return 0
    End Function

    Private Shared Function CompareModality(x As MultisensorCalibrationAndCorrection, y As MultisensorCalibrationAndCorrection) As Integer
        Return x.Modality.CompareTo(y.Modality)
    End Function

    Private Shared Function CompareAnode(x As MultisensorCalibrationAndCorrection, y As MultisensorCalibrationAndCorrection) As Integer
        Return x.Anode.CompareTo(y.Anode)
    End Function

    Private Shared Function CompareFilter(x As MultisensorCalibrationAndCorrection, y As MultisensorCalibrationAndCorrection) As Integer
        Return x.Filter.CompareTo(y.Filter)
    End Function

    Private Shared Function CompareIsBase(x As MultisensorCalibrationAndCorrection, y As MultisensorCalibrationAndCorrection) As Integer
        ' An entry counts as base when its correction is the identity. A base entry and a
        ' corrected entry with equal group, modality, anode and filter compare as -1, putting the
        ' base first.
        Dim isBaseX = x.Correction.IsIdentity
        Dim isBaseY = y.Correction.IsIdentity
        If isBaseX And isBaseY Then
            Return 0
        End If
        If (Not isBaseX) And (Not isBaseY) Then
            Return 0
        End If
        If isBaseX Then
            Return -1
        End If
        Return 1
    End Function
End Class
