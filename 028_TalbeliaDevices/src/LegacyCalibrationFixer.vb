' Normalizes calibrations kept in an older form. A name of "ge" becomes the GE DMR group,
' placeholder names are blanked, and an all-unknown anode and filter pair becomes ZrK with AgK.
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer.MultiSensorCalibration

Public Class LegacyCalibrationFixer
    Implements IFixLegacyCalibrations

    Public Sub Fix(item As KVStackCalibrationDTO) Implements IFixLegacyCalibrations.Fix
        FixGEGroupName(item)
        FixName(item)
        FixUnknownAnodeFilter(item)
    End Sub

    Private Sub FixGEGroupName(item As IKVStackCalibration)
        ' The comparison is case-insensitive and treats a null name as empty, so "GE" and "Ge"
        ' match too.
        Dim name As String = If(item.Name, "").ToLowerInvariant()
        If name = "ge" Then
            item.Name = ""
            item.GroupName = "GE DMR"
        End If
    End Sub

    Private Shared Sub FixName(item As IKVStackCalibration)
        Dim name As String = If(item.Name, "").ToLowerInvariant()
        If name = "standard" OrElse name = "general" Then
            item.Name = ""
        End If
    End Sub

    Private Shared Sub FixUnknownAnodeFilter(calibration As IKVStackCalibration)
        If calibration.AnodeMaterial = AnodeFilterMaterial.Unknown AndAlso
           calibration.FilterMaterial = AnodeFilterMaterial.Unknown Then
            calibration.AnodeMaterial = AnodeFilterMaterial.ZrK
            calibration.FilterMaterial = AnodeFilterMaterial.AgK
        End If
    End Sub
End Class
