' The time base for dose rates is chosen here: seconds, minutes or hours. Minutes and hours
' register a conversion from seconds in the shared StandardFormatFactory table. Seconds removes
' any conversion whose original unit is the second. Every handler broadcasts
' UnitFormatChangedMessage before checking SettingsWrapper, and only a real change is saved and
' reported to telemetry.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Telemetry
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels.Settings
Public Class DoseRateTimeBaseSettingsEntry
    Inherits SettingsEntry(Of TimeBase)

    Public Sub New(settingsWrapper As SettingsWrapper, messenger As IMessenger)
        MyBase.New(settingsWrapper, My.Resources.ViewModelResources.SettingsMenu_DoseRateTimeEntry_Title, messenger)
    End Sub

    Protected Overrides Sub InitValues()
        ' The seconds label is built from the Second unit's own symbol and name. The minute and
        ' hour labels use the prefix symbol and name of the SecondToMinute and SecondToHour
        ' conversion units instead.
        ValueDefinitions.Add(TimeBase.Seconds, New SettingsValue($"{StandardUnits.Second.Symbol} ({StandardUnits.Second.Name})", AddressOf SetTimeBaseToSecond))
        ValueDefinitions.Add(TimeBase.Minutes, New SettingsValue($"{StandardConversionUnits.SecondToMinute.Prefix.PrefixSymbol} ({StandardConversionUnits.SecondToMinute.Prefix.PrefixName})", AddressOf SetTimeBaseToMinute))
        ValueDefinitions.Add(TimeBase.Hours, New SettingsValue($"{StandardConversionUnits.SecondToHour.Prefix.PrefixSymbol} ({StandardConversionUnits.SecondToHour.Prefix.PrefixName})", AddressOf SetTimeBaseToHour))
    End Sub

    ''' <summary>
    ''' SelectedTimeBase is the key, so the stored value must be one of the three time bases added
    ''' above.
    ''' </summary>
    Protected Overrides Sub InitSelectedValue()
        SelectedValue = ValueDefinitions(SettingsWrapper.SelectedTimeBase)
    End Sub

    ''' <summary>
    ''' Seconds is handled by removal rather than by adding a conversion. Clearing the entries keyed
    ''' on StandardUnits.Second drops whichever minute or hour conversion was set before.
    ''' </summary>
    Private Sub SetTimeBaseToSecond()
        If StandardFormatFactory.UnitConverconversions.ContainsKey(StandardUnits.Second) Then _
            StandardFormatFactory.UnitConverconversions.RemoveEntriesForOriginalUnit(StandardUnits.Second)
        MessengerInstance.Send(New UnitFormatChangedMessage)
        If SettingsWrapper.SelectedTimeBase = TimeBase.Seconds Then Exit Sub

        SettingsWrapper.SelectedTimeBase = TimeBase.Seconds
        Obdedex.BuildingBlocks.Telemetry.Telemetry.Current.TrackEvent("App Setting Changed", "TimeBase", "Seconds")
    End Sub

    ''' <summary>
    ''' AddOrSet and the message run before the early exit, so re-selecting minutes when it is
    ''' already stored still re-applies the conversion.
    ''' </summary>
    Private Sub SetTimeBaseToMinute()
        StandardFormatFactory.UnitConverconversions.AddOrSet(StandardConversionUnits.SecondToMinute)
        MessengerInstance.Send(New UnitFormatChangedMessage)
        If SettingsWrapper.SelectedTimeBase = TimeBase.Minutes Then Exit Sub

        SettingsWrapper.SelectedTimeBase = TimeBase.Minutes
        Obdedex.BuildingBlocks.Telemetry.Telemetry.Current.TrackEvent("App Setting Changed", "TimeBase", "Minutes")
    End Sub

    Private Sub SetTimeBaseToHour()
        StandardFormatFactory.UnitConverconversions.AddOrSet(StandardConversionUnits.SecondToHour)
        MessengerInstance.Send(New UnitFormatChangedMessage)
        If SettingsWrapper.SelectedTimeBase = TimeBase.Hours Then Exit Sub

        SettingsWrapper.SelectedTimeBase = TimeBase.Hours
        Obdedex.BuildingBlocks.Telemetry.Telemetry.Current.TrackEvent("App Setting Changed", "TimeBase", "Hours")
    End Sub
End Class
End Namespace
