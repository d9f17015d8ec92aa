' Chooses a default calibration from a non-empty list by falling through ordered preferences.
' First comes an uncorrected Diagnostic entry labelled "Diagnostic" with anode W and filter Al,
' then any uncorrected Diagnostic entry, then an uncorrected Mammography entry with anode and
' filter Mo, and finally the first entry. Within each tier the earliest matching list entry wins.
' Each Has check runs its Find search, so the list is scanned again when a tier matches.
Imports System.Collections.Generic
Imports System.Linq
Imports Talbelia.Devices.AccuGold.Definitions

Public Class StandardCalibrationPicker

    Private ReadOnly _calibrations As List(Of MultisensorCalibrationAndCorrection)

    Public Sub New(calibrations As List(Of MultisensorCalibrationAndCorrection))
        ' The list is stored by reference, so later changes the caller makes to it affect what
        ' PickDefault returns.
        If calibrations Is Nothing Then Throw New ArgumentNullException
        _calibrations = calibrations
    End Sub

    Public Function PickDefault() As MultisensorCalibrationAndCorrection
        ' Emptiness is checked here at each pick rather than in the constructor, because the
        ' caller can still change the list.
        If _calibrations.Count = 0 Then Throw New ArgumentException
        Dim result As MultisensorCalibrationAndCorrection
        If HasDiagnostic() Then
            result = FindDiagnostic()
        ElseIf HasAnyDiagnostic() Then
            result = FindAnyDiagnostic()
        ElseIf HasMoMo() Then
            result = FindMoMo()
        Else
            result = _calibrations.First 'Fallback.
        End If
        Return result
    End Function

#Region "Select Standard Diagnostic Cal if any"

    Private Function HasDiagnostic() As Boolean
        Dim result As Boolean = False
        If Not FindDiagnostic() Is Nothing Then
            result = True
        End If
        Return result
    End Function

    Private Function FindDiagnostic() As MultisensorCalibrationAndCorrection
        For Each cal In _calibrations
            ' All five conditions must hold; an entry failing any one of them may still be picked
            ' by the broader FindAnyDiagnostic tier.
            If HasNoCorrection(cal) AndAlso cal.Modality = Modality.Diagnostic AndAlso cal.Label = "Diagnostic" AndAlso
                cal.Anode = AnodeFilterMaterial.W AndAlso
                cal.Filter = AnodeFilterMaterial.Al Then
                Return cal
            End If
        Next
        Return Nothing
    End Function

    Private Shared Function HasNoCorrection(c As MultisensorCalibrationAndCorrection) As Boolean
        ' TypeOf on Nothing yields False, so the OrElse branch is what lets entries without any
        ' correction count as uncorrected.
        Dim result As Boolean = (TypeOf c.Correction Is Digitizer.MultiSensorCalibration.IdentityMultisensorCorrection) OrElse
            (c.Correction Is Nothing)
        Return result
    End Function


    Private Function HasAnyDiagnostic() As Boolean
        Dim result As Boolean = False
        If Not FindAnyDiagnostic() Is Nothing Then
            result = True
        End If
        Return result
    End Function

    Private Function FindAnyDiagnostic() As MultisensorCalibrationAndCorrection
        For Each cal In _calibrations
            If HasNoCorrection(cal) AndAlso cal.Modality = Modality.Diagnostic Then
                Return cal
            End If
        Next
        Return Nothing
    End Function


    Private Function HasMoMo() As Boolean
        Dim result As Boolean = False
        If Not FindMoMo() Is Nothing Then
            result = True
        End If
        Return result
    End Function

    Private Function FindMoMo() As MultisensorCalibrationAndCorrection
        For Each cal In _calibrations
            If HasNoCorrection(cal) AndAlso cal.Modality = Modality.Mammography AndAlso
              cal.Anode = AnodeFilterMaterial.Mo AndAlso
              cal.Filter = AnodeFilterMaterial.Mo Then
                Return cal
            End If
        Next
        Return Nothing
    End Function

#End Region

End Class
