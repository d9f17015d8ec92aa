' The prefix for dose values is chosen here: micro, milli or none. Every handler goes through
' SetDoseScaling, which builds one fixed-prefix numeric format and registers it in
' ListFormatFactory for each dose-related unit. The handler then broadcasts
' UnitFormatChangedMessage and saves the choice in SettingsWrapper. A telemetry event is sent only
' when the stored scaling differs from the new one.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.Telemetry
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.Devices.AccuGold
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.Settings
Public Class DoseScalingSettingsEntry
    Inherits SettingsEntry(Of Scaling)

    Public Sub New(settingsWrapper As SettingsWrapper, messenger As IMessenger)
        MyBase.New(settingsWrapper, My.Resources.ViewModelResources.SettingsMenu_DoseScalingEntry_Title, messenger)
    End Sub

    ''' <summary>
    ''' The labels come from localized resources, and each Scaling key is paired with the handler
    ''' that applies the matching MetricPrefix.
    ''' </summary>
    Protected Overrides Sub InitValues()
        ValueDefinitions.Add(Scaling.Micro, New SettingsValue(My.Resources.ViewModelResources.SettingsMenu_DoseScalingEntry_OptionMicro, AddressOf SetDoseScalingToMicro))
        ValueDefinitions.Add(Scaling.Milli, New SettingsValue(My.Resources.ViewModelResources.SettingsMenu_DoseScalingEntry_OptionMilli, AddressOf SetDoseScalingToMilli))
        ValueDefinitions.Add(Scaling.None, New SettingsValue(My.Resources.ViewModelResources.SettingsMenu_DoseScalingEntry_OptionNone, AddressOf SetDoseScalingToNone))
    End Sub

    ''' <summary>
    ''' The stored Scaling must be one of the three keys added in InitValues to find a matching
    ''' entry.
    ''' </summary>
    Protected Overrides Sub InitSelectedValue()
        SelectedValue = ValueDefinitions(SettingsWrapper.SelectedScaling)
    End Sub

    ''' <summary>
    ''' The formats are rewritten and listeners are notified before the early exit, so selecting the
    ''' already stored Micro option still re-applies the micro format to every dose unit.
    ''' </summary>
    Private Sub SetDoseScalingToMicro()
        SetDoseScaling(MetricPrefix.Micro)
        MessengerInstance.Send(New Messages.UnitFormatChangedMessage)
        If SettingsWrapper.SelectedScaling = Scaling.Micro Then Exit Sub

        SettingsWrapper.SelectedScaling = Scaling.Micro
        Obdedex.BuildingBlocks.Telemetry.Telemetry.Current.TrackEvent("App Setting Changed", "Scaling", "Micro")
    End Sub

    ''' <summary>
    ''' None passes MetricPrefix.None, which is still applied as a fixed prefix and not as automatic
    ''' scaling.
    ''' </summary>
    Private Sub SetDoseScalingToNone()
        SetDoseScaling(MetricPrefix.None)
        MessengerInstance.Send(New Messages.UnitFormatChangedMessage)
        If SettingsWrapper.SelectedScaling = Scaling.None Then Exit Sub

        SettingsWrapper.SelectedScaling = Scaling.None
        Obdedex.BuildingBlocks.Telemetry.Telemetry.Current.TrackEvent("App Setting Changed", "Scaling", "None")
    End Sub

    Private Sub SetDoseScalingToMilli()
        SetDoseScaling(MetricPrefix.Milli)
        MessengerInstance.Send(New Messages.UnitFormatChangedMessage)
        If SettingsWrapper.SelectedScaling = Scaling.Milli Then Exit Sub

        SettingsWrapper.SelectedScaling = Scaling.Milli
        Obdedex.BuildingBlocks.Telemetry.Telemetry.Current.TrackEvent("App Setting Changed", "Scaling", "Milli")
    End Sub

    ''' <summary>
    ''' The ScaleMode is always FixedPrefix, so only the prefix varies between the options. For
    ''' example, Milli builds a format with ScaleModeFixPrefix set to an SIMetricPrefix of
    ''' MetricPrefix.Milli. That one format object is then passed to AddOrSet for Gray,
    ''' GrayPerSecond, GraySquareMeter, GraySquareMeterPerSecond and GrayMeter. Any new dose-related
    ''' unit must be added to this list to follow the chosen scaling.
    ''' </summary>
    Private Sub SetDoseScaling(prefix As MetricPrefix)
        Dim formatDose As New FormatForValueOfNumeric() With {
            .ScaleMode = ScaleMode.FixedPrefix,
            .ScaleModeFixPrefix = New SIMetricPrefix(prefix)
        }

        ' Set the format for all units that represent Dose.
        ListFormatFactory.ListFormats.AddOrSet(StandardUnits.Gray, formatDose)
        ListFormatFactory.ListFormats.AddOrSet(StandardUnits.GrayPerSecond, formatDose)
        ListFormatFactory.ListFormats.AddOrSet(UnitDefinitions.GraySquareMeter, formatDose)
        ListFormatFactory.ListFormats.AddOrSet(UnitDefinitions.GraySquareMeterPerSecond, formatDose)
        ListFormatFactory.ListFormats.AddOrSet(UnitDefinitions.GrayMeter, formatDose)
    End Sub
End Class
End Namespace
