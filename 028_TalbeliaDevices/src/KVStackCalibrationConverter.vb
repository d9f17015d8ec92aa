' Copies kV-stack calibration data between IKVStackCalibration implementations, producing either a
' new KVStackCalibrationDTO or a new KVStackCalibration from any source. Every conversion runs
' through Merge, which first copies the header fields and then picks a copy strategy. When both
' sides are KVStackCalibration it hands off to CopyFrom. Otherwise it copies the general
' parameters, the extended thresholds and the 7×7 matrices one property at a time through the
' interface. DumpToFile is separate and writes a KVStackCalibration's BaseArray as tab-separated
' text.
Imports System.Xml.Serialization
Imports System.Text
''' <summary>Converts old object representations of calibrated kV-Stack-values </summary>
''' <remarks></remarks>
Public Class KVStackCalibrationConverter

    ''' <summary>
    ''' Private constructor, so the class is used only through its Shared members.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Builds an empty DTO and fills it through Merge, so the result gets the source's header and
    ''' data fields whatever the source's concrete type.
    ''' </summary>
    Public Shared Function ConvertToDTO(ByVal source As IKVStackCalibration) As KVStackCalibrationDTO

        Dim retVal As New KVStackCalibrationDTO

        Merge(retVal, source)
        Return retVal
    End Function

    Public Shared Function Convert(ByVal source As IKVStackCalibration) As KVStackCalibration

        Dim retVal As New KVStackCalibration

        Merge(retVal, source)
        Return retVal
    End Function


    ''' <summary>
    ''' Header fields are copied before the type check, so they reach dest on both paths. For
    ''' example, a DTO source merged into a KVStackCalibration dest takes the InDirectMerge path
    ''' because the source test fails.
    ''' </summary>
    Public Shared Sub Merge(ByVal dest As IKVStackCalibration, ByVal source As IKVStackCalibration)
        MergeHeaderParameters(dest, source)
        If (TypeOf dest Is KVStackCalibration) And (TypeOf source Is KVStackCalibration) Then
            DirectMerge(DirectCast(dest, KVStackCalibration), DirectCast(source, KVStackCalibration))
        Else
            InDirectMerge(dest, source)
        End If
    End Sub

    Private Shared Sub MergeHeaderParameters(ByVal dest As IKVStackCalibration, ByVal source As IKVStackCalibration)
        dest.Name = source.Name
        dest.AnodeMaterial = source.AnodeMaterial
        dest.FilterMaterial = source.FilterMaterial
        dest.IssueDate = source.IssueDate
        dest.Modality = source.Modality

        dest.SensorSerial = source.SensorSerial
        dest.DigitizerSerial = source.DigitizerSerial
        dest.EnableShowCalibration = source.EnableShowCalibration
        dest.IsHidden = source.IsHidden

        dest.Guid = source.Guid
        dest.IsDefault = source.IsDefault
        dest.SensorGeneration = source.SensorGeneration
    End Sub

    ''' <summary>
    ''' Public, so callers holding two KVStackCalibration instances can call it directly and skip
    ''' the header copy; the result then depends entirely on CopyFrom.
    ''' </summary>
    Public Shared Sub DirectMerge(ByVal dest As KVStackCalibration, ByVal source As KVStackCalibration)
        dest.CopyFrom(source)
    End Sub

    ''' <summary>
    ''' Works for any pair of implementations because it copies only through the interface, but it
    ''' copies no header fields; Merge supplies those.
    ''' </summary>
    Public Shared Sub InDirectMerge(ByVal dest As IKVStackCalibration, ByVal source As IKVStackCalibration)
        MergeGeneralParameters(dest, source)
        MergeExtendedThresholds(dest, source)
        MergeMatrix(dest, source)
    End Sub

    Private Shared Sub MergeGeneralParameters(ByVal dest As IKVStackCalibration, ByVal source As IKVStackCalibration)
        dest.Iterations = source.Iterations
        dest.kVConverge = source.kVConverge
        dest.FilterConverge = source.FilterConverge
        dest.StartmmAl = source.StartmmAl
        dest.ResetmmAl = source.ResetmmAl
        dest.MaxmmAl = source.MaxmmAl
        dest.MinmmAl = source.MinmmAl
        dest.SwitchFastkV = source.SwitchFastkV
        dest.SwitchSlowkV = source.SwitchSlowkV
        dest.ThickSwitch = source.ThickSwitch
        dest.StartkV = source.StartkV
        dest.MinkV = source.MinkV
        dest.MaxkV = source.MaxkV

    End Sub

    Public Shared Sub MergeExtendedThresholds(ByVal dest As IKVStackCalibration, ByVal source As IKVStackCalibration)
        dest.NoiseThresholdSampleD1 = source.NoiseThresholdSampleD1
        dest.NoiseThresholdSampleD2 = source.NoiseThresholdSampleD2
        dest.NoiseThresholdSampleD3 = source.NoiseThresholdSampleD3
        dest.NoiseThresholdSampleD4 = source.NoiseThresholdSampleD4
        dest.NoiseThresholdAverageD1 = source.NoiseThresholdAverageD1
        dest.NoiseThresholdAverageD2 = source.NoiseThresholdAverageD2
        dest.NoiseThresholdAverageD3 = source.NoiseThresholdAverageD3
        dest.NoiseThresholdAverageD4 = source.NoiseThresholdAverageD4
        dest.PPVMinkV1 = source.PPVMinkV1
        dest.PPVMinkV2 = source.PPVMinkV2
        dest.PPVMinkV3 = source.PPVMinkV3
        dest.PPVExp1 = source.PPVExp1
        dest.PPVExp2 = source.PPVExp2
        dest.PPVExp3 = source.PPVExp3
        dest.ScaledMinR1Output = source.ScaledMinR1Output
        dest.OverrideSwitchFastkV = source.OverrideSwitchFastkV
        dest.OverrideMinR1Output = source.OverrideMinR1Output

    End Sub

    ''' <summary>
    ''' Both index loops run 0 to 6, so each matrix is treated as 7×7 (49 cells) and R2Norm as seven
    ''' entries. The first assignment uses the interface's default indexed property.
    ''' </summary>
    Private Shared Sub MergeMatrix(ByVal dest As IKVStackCalibration, ByVal source As IKVStackCalibration)

        For i As Integer = 0 To 6
            For h As Integer = 0 To 6
                dest(i, h) = source(i, h)
                dest.R1HighkV(i, h) = source.R1HighkV(i, h)
                dest.R2LowkV(i, h) = source.R2LowkV(i, h)
                dest.R2Lowxf(i, h) = source.R2Lowxf(i, h)
                dest.R2Highxf(i, h) = source.R2Highxf(i, h)
                dest.DoseScaling(i, h) = source.DoseScaling(i, h)
                dest.HVL(i, h) = source.HVL(i, h)
            Next
        Next
        For j As Integer = 0 To 6
            dest.R2Norm(j) = source.R2Norm(j)
        Next
    End Sub

    ''' <summary>
    ''' Writes seven lines, one per row, each holding 72 values read as BaseArray(col, row), with a
    ''' tab after every value including the last. The False argument overwrites an existing file
    ''' instead of appending to it.
    ''' </summary>
    Public Shared Sub DumpToFile(ByVal source As KVStackCalibration, ByVal fileName As String)
        Dim s As New StringBuilder
        For row As Integer = 0 To 6
            For col As Integer = 0 To 71
                s.Append(source.BaseArray(col, row))
                s.Append(vbTab)
            Next
            s.AppendLine()
        Next
        My.Computer.FileSystem.WriteAllText(fileName, s.ToString, False)
    End Sub
End Class
