' Builds the default "automatic" viewing profile for each device variant by overriding
' ProfileMapper's per-variant hooks. Every override follows the same path: it creates a
' ViewingProfileData under one shared name and GUID, appends item/sensor/device triples in a fixed
' order, sets a column and row count, and wraps the data in a new ViewingProfile. The only state
' the methods share is the two constants and the DeviceType the mapper was constructed with, which
' is stamped into every triple. Each call returns a freshly built profile, so callers never share
' item lists between results.
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Profiles

Namespace CommonTypes.Profiles
Partial Public Class MeasureViewProfileMapper
    Inherits ProfileMapper

    ''' <summary>
    ''' Every generated profile, whatever the variant or device, gets this same GUID, so the
    ''' identity marks a profile as "automatic" rather than telling variants apart.
    ''' </summary>
    Protected Const AutomaticProfileGuid As String = "6FD065F1-5CBD-46A9-BE73-4A0B3626FC50"

    ''' <summary>
    ''' Display name given to every generated profile; like the GUID, it is identical across all
    ''' variants.
    ''' </summary>
    Protected Const AutomaticProfileName As String = "Automatic Profile"


    ''' <summary>
    ''' Leaves DeviceType at whatever the base class holds by default, so triples built by an
    ''' instance created this way carry that value, not a chosen device.
    ''' </summary>
    Sub New()
        'for dataspaces
    End Sub

    ''' <summary>
    ''' The device type handed to the base here is the one read back through DeviceType as the third
    ''' part of every triple below.
    ''' </summary>
    Sub New(deviceType As DeviceType)
        MyBase.New(deviceType)
    End Sub

#Region "Automatic (generated) profile for any DeviceType"
    ''' <summary>
    ''' Twelve items, each taken from either the Multi or the Digitizer sensor, laid out on a 3 by 4
    ''' grid; 3 × 4 = 12, so there is one item per cell and no Empty padding is needed.
    ''' </summary>
    Protected Overrides Function ProfileForAgms() As ViewingProfile
        Dim pd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With pd.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        End With

        ' ColumnCount times RowCount should stay in step with the item count above; adding a
        ' thirteenth item would need the grid to grow or an item to be dropped.
        pd.ColumnCount = 3
        pd.RowCount = 4

        Dim vp As New ViewingProfile(pd)
        Return vp
    End Function

    ''' <summary>
    ''' Same grid and item count as the plain variant, but PeakAverageRate takes the place of HVL,
    ''' and the order of the later items differs.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsFluro() As ViewingProfile
        Dim pd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With pd.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverageRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
        End With

        pd.ColumnCount = 3
        pd.RowCount = 4

        Dim vp As New ViewingProfile(pd)
        Return vp
    End Function

    ''' <summary>
    ''' For dose diode variants, Dose, DoseRate and DosePerPulse are each added twice, once from
    ''' Multi and once from DoseDiode, with the two entries next to each other so the pair can be
    ''' compared.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDDFluro() As ViewingProfile
        Dim pd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With pd.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            ' The triple repeats the item type of the line above with a different sensor; the
            ' sensor is what keeps the two entries distinct.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
        End With

        ' The grid widens to 4 columns here; with 14 items the 4 by 4 layout has more cells than
        ' entries.
        pd.ColumnCount = 4
        pd.RowCount = 4

        Dim vp As New ViewingProfile(pd)
        Return vp
    End Function

    ''' <summary>
    ''' Combines dose diode and mA clamp readings: 15 real items plus one Empty entry make 16, which
    ''' matches the 4 by 4 grid exactly.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDDClampFluro() As ViewingProfile
        Dim pd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With pd.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseAverageDuration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            ' Current and CurrentRate are taken from the mA sensor, the only sensor used for them
            ' in this file.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' Empty with Sensors.Null is a placeholder entry that pads the list to the cell count
            ' rather than naming a measurement.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With

        pd.ColumnCount = 4
        pd.RowCount = 4

        Dim vp As New ViewingProfile(pd)
        Return vp
    End Function

    ''' <summary>
    ''' Thirteen real items, including DosePermAs and the two mA clamp readings, followed by three
    ''' Empty placeholders bring the total to 16 for the 4 by 4 grid.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsClampFluro() As ViewingProfile
        Dim pd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With pd.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' Three identical Empty triples are allowed; the list keeps duplicates, so each one
            ' occupies its own position.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With

        pd.ColumnCount = 4
        pd.RowCount = 4

        Dim vp As New ViewingProfile(pd)
        Return vp
    End Function

    ''' <summary>
    ''' For ion chamber variants, Dose, DoseRate and DosePerPulse are each added from both Multi and
    ''' IonChamber, mirroring the dose diode layout; the 12 items exactly fill the 4 by 3 grid (4 ×
    ''' 3 = 12).
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICFluro() As ViewingProfile
        Dim pd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With pd.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        End With

        ' Only variant pair here with 3 rows and 4 columns, which is the reverse of the 3 by 4
        ' shape used by the first two methods.
        pd.ColumnCount = 4
        pd.RowCount = 3

        Dim vp As New ViewingProfile(pd)
        Return vp
    End Function

    ''' <summary>
    ''' Leads with the DAPChamber readings, DoseAreaProduct and its rate, and puts their per-pulse
    ''' value near the end; together with Multi and Digitizer items this gives 12 entries for the 4
    ''' by 3 grid.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDAPFluro() As ViewingProfile
        Dim pd As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With pd.Items
            ' DoseAreaProduct and DoseAreaProductRate come from DAPChamber, and no other method in
            ' this file uses that sensor.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            ' DoseAreaProductPerPulse is placed directly before the Multi DosePerPulse, so the two
            ' per-pulse values sit side by side at the end of the list.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
        End With

        ' 4 × 3 = 12 matches the twelve triples above, so the grid needs no Empty padding.
        pd.ColumnCount = 4
        pd.RowCount = 3

        Dim vp As New ViewingProfile(pd)
        Return vp
    End Function

#End Region


End Class
End Namespace
