' The preferred voltage type is chosen here: peak, average or practical peak. The labels are taken
' from the long label resources of the matching ItemTypes. Unlike the unit entries, the handlers
' change no formats and send no message. They only save the choice in SettingsWrapper and send a
' telemetry event when it differs from the stored one.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Telemetry
Imports Talbelia.Devices.AccuGold
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.Settings
Friend Class PreferredVoltageTypeSettingsEntry
    Inherits SettingsEntry(Of VoltageType)

    Public Sub New(settingsWrapper As SettingsWrapper, messengerInstance As IMessenger)
        MyBase.New(settingsWrapper, My.Resources.ViewModelResources.SettingsMenu_PreferredVoltageTypeEntry_Title, messengerInstance)
    End Sub

    ''' <summary>
    ''' Only the practical peak label adds the short label in parentheses after the long one.
    ''' </summary>
    Protected Overrides Sub InitValues()
        ValueDefinitions.Add(VoltageType.PeakVoltage, New SettingsValue($"{ItemTypes.PeakAverage.LabelResource.LabelLong}", AddressOf SetTopPeakVoltage))
        ValueDefinitions.Add(VoltageType.AverageVoltage, New SettingsValue($"{ItemTypes.KVAverage.LabelResource.LabelLong}", AddressOf SetToAverageVoltage))
        ValueDefinitions.Add(VoltageType.PracticalPeakVoltage, New SettingsValue($"{ItemTypes.KVPPV.LabelResource.LabelLong} ({ItemTypes.KVPPV.LabelResource.LabelShort})", AddressOf SetToPracticalPeakVoltage))
    End Sub

    ''' <summary>
    ''' The early exit makes re-selecting the stored type a no-op, so no save and no telemetry event
    ''' happen.
    ''' </summary>
    Private Sub SetToPracticalPeakVoltage()
        If SettingsWrapper.PreferredVoltageType = VoltageType.PracticalPeakVoltage Then Exit Sub

        SettingsWrapper.PreferredVoltageType = VoltageType.PracticalPeakVoltage
        Telemetry.Current.TrackEvent("App Setting Changed", "VoltageType", "PracticalPeakVoltage")
    End Sub

    Private Sub SetTopPeakVoltage()
        If SettingsWrapper.PreferredVoltageType = VoltageType.PeakVoltage Then Exit Sub

        SettingsWrapper.PreferredVoltageType = VoltageType.PeakVoltage
        Telemetry.Current.TrackEvent("App Setting Changed", "VoltageType", "PeakVoltage")
    End Sub

    Private Sub SetToAverageVoltage()
        If SettingsWrapper.PreferredVoltageType = VoltageType.AverageVoltage Then Exit Sub

        SettingsWrapper.PreferredVoltageType = VoltageType.AverageVoltage
        Telemetry.Current.TrackEvent("App Setting Changed", "VoltageType", "AverageVoltage")
    End Sub

    ''' <summary>
    ''' PreferredVoltageType is used directly as the key, so it must be one of the three types added
    ''' in InitValues.
    ''' </summary>
    Protected Overrides Sub InitSelectedValue()
        SelectedValue = ValueDefinitions(SettingsWrapper.PreferredVoltageType)
    End Sub
End Class
End Namespace
