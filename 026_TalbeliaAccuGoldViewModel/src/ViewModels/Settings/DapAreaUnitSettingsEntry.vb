' The area unit used for DAP values is chosen here, with two options: square centimetre and square
' metre. Each option is labelled with its unit symbol from UnitDefinitions. Choosing an option
' changes the conversion table shared in StandardFormatFactory, broadcasts
' UnitFormatChangedMessage so displayed values can refresh, and then saves the choice in
' SettingsWrapper. A telemetry event is sent only when the saved choice actually changes.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Telemetry
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Devices.AccuGold
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.Settings
Public Class DapAreaUnitSettingsEntry
     Inherits SettingsEntry(Of DapAreaUnit)

    Public Sub New(settingsWrapper As SettingsWrapper, messenger As IMessenger)
        MyBase.New(settingsWrapper, My.Resources.ViewModelResources.SettingsMenu_DapAreaUnitEntry_Title, messenger)
    End Sub

    Protected Overrides Sub InitValues()
        AddSquareCentimeterSetting()
        AddSquareMeterSetting()
    End Sub

    Private Sub AddSquareCentimeterSetting()
        Dim setting = New SettingsValue(UnitDefinitions.SquareCentimeter.Symbol, AddressOf OnSquareCentimeterSettingSelected)
        ValueDefinitions.Add(DapAreaUnit.SquareCentimeter, setting)
    End Sub

    ''' <summary>
    ''' The conversion update and the message come before the stored-value check. As a result,
    ''' choosing square centimetre when it is already stored still re-registers the conversion and
    ''' notifies listeners. Only the save and the telemetry event are skipped.
    ''' </summary>
    Private Sub OnSquareCentimeterSettingSelected()
        StandardFormatFactory.UnitConverconversions.AddOrSet(UnitDefinitions.SquareCentimeter)
        MessengerInstance.Send(New UnitFormatChangedMessage)
        If Not SettingsWrapper.SelectedDapAreaUnit = DapAreaUnit.SquareCentimeter Then
            SettingsWrapper.SelectedDapAreaUnit = DapAreaUnit.SquareCentimeter
            Obdedex.BuildingBlocks.Telemetry.Telemetry.Current.TrackEvent("App Setting Changed", "DapAreaUnit", "SquareCentimeter")
        End If
    End Sub

    Private Sub AddSquareMeterSetting()
        Dim setting = New SettingsValue(UnitDefinitions.SquareMeter.Symbol, AddressOf OnSquareMeterSettingSelected)
        ValueDefinitions.Add(DapAreaUnit.SquareMeter, setting)
    End Sub

    ''' <summary>
    ''' Square metre is handled by removing conversion entries instead of adding one. The
    ''' ContainsKey guard skips the removal when SquareMeter has no entry, but the message is
    ''' broadcast in both cases.
    ''' </summary>
    Private Sub OnSquareMeterSettingSelected()
        If StandardFormatFactory.UnitConverconversions.ContainsKey(UnitDefinitions.SquareMeter) Then _
            StandardFormatFactory.UnitConverconversions.RemoveEntriesForOriginalUnit(UnitDefinitions.SquareMeter)
        MessengerInstance.Send(New UnitFormatChangedMessage)
        If SettingsWrapper.SelectedDapAreaUnit <> DapAreaUnit.SquareMeter Then
            SettingsWrapper.SelectedDapAreaUnit = DapAreaUnit.SquareMeter
            Obdedex.BuildingBlocks.Telemetry.Telemetry.Current.TrackEvent("App Setting Changed", "DapAreaUnit", "SquareMeter")
        End If
    End Sub

    ''' <summary>
    ''' The stored unit is used directly as the key, so it must be one of the two units added in
    ''' InitValues.
    ''' </summary>
    Protected Overrides Sub InitSelectedValue()
        SelectedValue = ValueDefinitions(SettingsWrapper.SelectedDapAreaUnit)
    End Sub
End Class
End Namespace
