' The length unit used for DLP values is chosen here, with two options: centimetre and metre.
' Centimetre adds its unit to the shared StandardFormatFactory conversion table. Metre removes the
' entries whose original unit is DLPMeter. Both broadcast UnitFormatChangedMessage and then save
' the choice in SettingsWrapper, with a telemetry event only on an actual change.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Telemetry
Imports Obdedex.MeasurementFramework.Formats
Imports Talbelia.Devices.AccuGold
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.Settings
Public Class DlpLengthUnitSettingsEntry
    Inherits SettingsEntry(Of DlpLengthUnit)

    Public Sub New(settingsWrapper As SettingsWrapper, messenger As IMessenger)
        MyBase.New(settingsWrapper, My.Resources.ViewModelResources.SettingsMenu_DlpLengthUnitEntry_Title, messenger)
    End Sub

    Protected Overrides Sub InitValues()
        AddCentimeterSetting()
        AddMeterSetting()
    End Sub

    ''' <summary>
    ''' The label is the Centimeter symbol, and the same UnitDefinitions.Centimeter object is the
    ''' one OnCentimeterSettingSelected registers.
    ''' </summary>
    Private Sub AddCentimeterSetting()
        Dim setting = New SettingsValue(UnitDefinitions.Centimeter.Symbol, AddressOf OnCentimeterSettingSelected)
        ValueDefinitions.Add(DlpLengthUnit.Centimeter, setting)
    End Sub

    ''' <summary>
    ''' The conversion and message run even when Centimeter is already stored, so re-selecting it
    ''' re-applies the format. The stored-value check only gates the save and the telemetry event.
    ''' </summary>
    Private Sub OnCentimeterSettingSelected()
        StandardFormatFactory.UnitConverconversions.AddOrSet(UnitDefinitions.Centimeter)
        MessengerInstance.Send(New Messages.UnitFormatChangedMessage)
        If Not SettingsWrapper.SelectedDlpLengthUnit = DlpLengthUnit.Centimeter Then
            SettingsWrapper.SelectedDlpLengthUnit = DlpLengthUnit.Centimeter
            Obdedex.BuildingBlocks.Telemetry.Telemetry.Current.TrackEvent("App Setting Changed", "DlpLengthUnit", "Centimeter")
        End If
    End Sub

    ''' <summary>
    ''' The metre option uses UnitDefinitions.DLPMeter for both its label and the conversion key in
    ''' OnMeterSettingSelected.
    ''' </summary>
    Private Sub AddMeterSetting()
        Dim setting = New SettingsValue(UnitDefinitions.DLPMeter.Symbol, AddressOf OnMeterSettingSelected)
        ValueDefinitions.Add(DlpLengthUnit.Meter, setting)
    End Sub

    ''' <summary>
    ''' The ContainsKey guard means nothing is removed when DLPMeter has no registered conversion,
    ''' but the message is still sent.
    ''' </summary>
    Private Sub OnMeterSettingSelected()
        If StandardFormatFactory.UnitConverconversions.ContainsKey(UnitDefinitions.DLPMeter) Then _
            StandardFormatFactory.UnitConverconversions.RemoveEntriesForOriginalUnit(UnitDefinitions.DLPMeter)
        MessengerInstance.Send(New Messages.UnitFormatChangedMessage)
        If Not SettingsWrapper.SelectedDlpLengthUnit = DlpLengthUnit.Meter Then
            SettingsWrapper.SelectedDlpLengthUnit = DlpLengthUnit.Meter
            Obdedex.BuildingBlocks.Telemetry.Telemetry.Current.TrackEvent("App Setting Changed", "DlpLengthUnit", "Meter")
        End If
    End Sub

    Protected Overrides Sub InitSelectedValue()
        SelectedValue = ValueDefinitions(SettingsWrapper.SelectedDlpLengthUnit)
    End Sub
End Class
End Namespace
