Imports System
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer.MultiSensorCalibration
''' <summary>
''' Merge different types of IKVStackCalibration
''' </summary>
''' <remarks>
''' Currently used to copy from DB to device.
''' </remarks>
Public NotInheritable Class KVStackCalibrationConverter

  Private Sub New()
  End Sub

  <Obsolete("Only used in tests")>
  Public Shared Function Convert(source As IKVStackCalibration) As KVStackCalibration
    Dim dest = New KVStackCalibration()
    Merge(dest, source)
    Return dest
  End Function

  <Obsolete("Only used in tests")>
  Public Shared Function ConvertToDTO(source As IKVStackCalibration) As KVStackCalibrationDTO
    Dim dest = New KVStackCalibrationDTO()
    Merge(dest, source)
    Return dest
  End Function

  <Obsolete("Not used")>
  Public Shared Sub DumpToFile(source As KVStackCalibration, fileName As String)
    Dim sb As New System.Text.StringBuilder

    For row = 0 To 6
      For col = 0 To 71
        sb.Append(source.BaseArray(col, row))
        sb.Append(vbTab)
      Next
      sb.AppendLine()
    Next
    My.Computer.FileSystem.WriteAllText(fileName, sb.ToString(), False)
  End Sub

  Public Shared Sub Merge(dest As KVStackCalibration, source As KVStackCalibration)
    MergeHeaderParameters(dest, source)
    DirectMerge(dest, source)
  End Sub

  Public Shared Sub Merge(dest As IKVStackCalibration, source As IKVStackCalibration)
    Dim castDest = TryCast(dest, KVStackCalibration)
    Dim castSource = TryCast(source, KVStackCalibration)
    If castSource IsNot Nothing AndAlso castDest IsNot Nothing Then
      Merge(castDest, castSource)
    Else
      MergeHeaderParameters(dest, source)
      InDirectMerge(dest, source)
    End If
  End Sub

  <Obsolete("Not needed as Public? 
                  It is already called from 'Merge(IKVStackCalibration, IKVStackCalibration)', 
                  but when done several times it changes result.")>
  Public Shared Sub MergeExtendedThresholds(dest As IKVStackCalibration, source As IKVStackCalibration)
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

    dest.ScaledMinR1Output = source.ScaledMinR1Output 'vs. R1Min in correction table
    dest.OverrideSwitchFastkV = source.OverrideSwitchFastkV 'vs. SwitchFastkV in correction table
    dest.OverrideMinR1Output = source.OverrideMinR1Output
  End Sub

  Private Shared Sub DirectMerge(dest As KVStackCalibration, source As KVStackCalibration)
    dest.CopyFrom(source)
  End Sub

  Private Shared Sub InDirectMerge(dest As IKVStackCalibration, source As IKVStackCalibration)
    MergeGeneralParameters(dest, source)
    MergeExtendedThresholds(dest, source)
    MergeMatrix(dest, source)
  End Sub

  Private Shared Sub MergeGeneralParameters(dest As IKVStackCalibration, source As IKVStackCalibration)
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


  Private Shared Sub MergeHeaderParameters(dest As IKVStackCalibration, source As IKVStackCalibration)
    dest.Name = source.Name
    dest.GroupName = source.GroupName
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

  Private Shared Sub MergeMatrix(dest As IKVStackCalibration, source As IKVStackCalibration)
    For i = 0 To 6
      For j = 0 To 6
        dest.R1LowkV(i, j) = source.R1LowkV(i, j)
        dest.R1HighkV(i, j) = source.R1HighkV(i, j)
        dest.R2LowkV(i, j) = source.R2LowkV(i, j)
        dest.R2Lowxf(i, j) = source.R2Lowxf(i, j)
        dest.R2Highxf(i, j) = source.R2Highxf(i, j)
        dest.DoseScaling(i, j) = source.DoseScaling(i, j)
        dest.HVL(i, j) = source.HVL(i, j)
      Next
    Next
    For i = 0 To 6
      dest.R2Norm(i) = source.R2Norm(i)
    Next
  End Sub
End Class
End Namespace
