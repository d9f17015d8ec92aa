' The unit for dose values is chosen here: gray, röntgen or sievert. Röntgen and sievert register
' their conversion unit in the shared StandardFormatFactory table. Gray removes the entries whose
' original unit is gray. Each handler broadcasts UnitFormatChangedMessage first and then saves the
' choice in SettingsWrapper, sending a telemetry event only on an actual change.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Telemetry
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Units

Namespace ViewModels.Settings
Public Class DoseUnitSettingsEntry
    Inherits SettingsEntry(Of DoseUnit)

    Public Sub New(settingsWrapper As SettingsWrapper, messenger As IMessenger)
        MyBase.New(settingsWrapper, My.Resources.ViewModelResources.SettingsMenu_DoseUnitEntry_Title, messenger)
    End Sub

    Protected Overrides Sub InitValues()
        ' Each label is the unit's symbol followed by its name in parentheses. Gray comes from
        ' StandardUnits, while röntgen and sievert come from StandardConversionUnits.
        ValueDefinitions.Add(DoseUnit.Gray, New SettingsValue($"{StandardUnits.Gray.Symbol} ({StandardUnits.Gray.Name})", AddressOf SetDoseUnitToGray))
        ValueDefinitions.Add(DoseUnit.Röntgen, New SettingsValue($"{StandardConversionUnits.Röntgen.Symbol} ({StandardConversionUnits.Röntgen.Name})", AddressOf SetDoseUnitToRöntgen))
        ValueDefinitions.Add(DoseUnit.Sievert, New SettingsValue($"{StandardConversionUnits.Sievert.Symbol} ({StandardConversionUnits.Sievert.Name})", AddressOf SetDoseUnitToSievert))
    End Sub

    ''' <summary>
    ''' SelectedDoseUnit is the key, so it must be gray, röntgen or sievert to match an entry.
    ''' </summary>
    Protected Overrides Sub InitSelectedValue()
        SelectedValue = ValueDefinitions(SettingsWrapper.SelectedDoseUnit)
    End Sub

    ''' <summary>
    ''' The conversion and message are applied even when röntgen is already stored. The stored-value
    ''' check only prevents a redundant save and telemetry event.
    ''' </summary>
    Private Sub SetDoseUnitToRöntgen()
        StandardFormatFactory.UnitConverconversions.AddOrSet(StandardConversionUnits.Röntgen)
        MessengerInstance.Send(New Messages.UnitFormatChangedMessage)
        If SettingsWrapper.SelectedDoseUnit = DoseUnit.Röntgen Then Exit Sub

        SettingsWrapper.SelectedDoseUnit = DoseUnit.Röntgen
        Obdedex.BuildingBlocks.Telemetry.Telemetry.Current.TrackEvent("App Setting Changed", "DoseUnit", "Röntgen")
    End Sub

    Private Sub SetDoseUnitToSievert()
        StandardFormatFactory.UnitConverconversions.AddOrSet(StandardConversionUnits.Sievert)
        MessengerInstance.Send(New Messages.UnitFormatChangedMessage)
        If SettingsWrapper.SelectedDoseUnit = DoseUnit.Sievert Then Exit Sub

        SettingsWrapper.SelectedDoseUnit = DoseUnit.Sievert
        Obdedex.BuildingBlocks.Telemetry.Telemetry.Current.TrackEvent("App Setting Changed", "DoseUnit", "Sievert")
    End Sub

    ''' <summary>
    ''' Gray is handled by removing conversions keyed on StandardUnits.Gray, which drops a
    ''' previously registered röntgen or sievert conversion. The ContainsKey guard skips the removal
    ''' when no such entry exists.
    ''' </summary>
    Private Sub SetDoseUnitToGray()
        If StandardFormatFactory.UnitConverconversions.ContainsKey(StandardUnits.Gray) Then _
            StandardFormatFactory.UnitConverconversions.RemoveEntriesForOriginalUnit(StandardUnits.Gray)
        MessengerInstance.Send(New Messages.UnitFormatChangedMessage)
        If SettingsWrapper.SelectedDoseUnit = DoseUnit.Gray Then Exit Sub

        SettingsWrapper.SelectedDoseUnit = DoseUnit.Gray
        Obdedex.BuildingBlocks.Telemetry.Telemetry.Current.TrackEvent("App Setting Changed", "DoseUnit", "Gray")
    End Sub
End Class
End Namespace
