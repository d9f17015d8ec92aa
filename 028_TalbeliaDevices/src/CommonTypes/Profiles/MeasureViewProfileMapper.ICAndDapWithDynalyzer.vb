' Builds the fixed grid layouts the mapper returns for sensor combinations that pair a Dynalyzer
' with an ion chamber, DAP chamber, dose diode or mA clamp. Every override follows the same three
' steps. It creates a ViewingProfileData under the shared automatic name and identifier, then
' appends MeasurementItemIdentifierTriple entries, each pairing an item type with the sensor that
' supplies it and the mapper's DeviceType. Finally it sets ColumnCount and RowCount and wraps the
' data in a ViewingProfile. List order is the only position information given, and in every method
' the entry count equals ColumnCount times RowCount. Empty entries on the Null sensor fill any
' slot that has no measurement, and each call builds new objects rather than reusing earlier ones.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
Partial Public Class MeasureViewProfileMapper
    Inherits ProfileMapper

#Region " Constant Profile Titles"

#End Region

#Region "KV w/o IC"
    ''' <summary>
    ''' Nine-entry layout for the ion chamber with the Dynalyzer in its Fluro form: kV and timing
    ''' readings first, then pulse rate, then three ion-chamber dose values. Unlike the DAP layouts
    ''' it has no Empty slot, so all nine positions carry a measurement.
    ''' </summary>
    Protected Overrides Function ProfileForIcAndDynalyzerFluro() As ViewingProfile
        ' Every profile in this file is created with the same AutomaticProfileName and the Guid
        ' built from AutomaticProfileGuid, so two profiles returned here can be told apart only by
        ' their items and grid size.
        Dim estProfile = New ViewingProfileData(
            AutomaticProfileName,
            New Guid(AutomaticProfileGuid))

        ' Each triple names what to show, the sensor that produces it and the mapper's DeviceType.
        ' Duration, FWHM and pulse rate are taken from the Digitizer, while the kV values come
        ' from the Dynalyzer.
        With estProfile.Items
            '#1:KV Avg
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            '#2:KV Peak
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            '#3:Duration
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            '#4:KVP/PPV
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            '#5:FWHM
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            '#6:Pulse Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            '#7:Ion Chamber: Dose
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            '#8:Ion Chamber: Dose Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            '#9:Ion Chamber: Dose/Pulse
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
        End With
        'set the columns to im mode (3 columns)
        estProfile.ColumnCount = 3
        'set 3 row
        estProfile.RowCount = 3

        ' The item count is kept equal to columns times rows, here 3 × 3 = 9. Adding an entry
        ' without raising the counts or removing an Empty entry would break that match.
        Return New ViewingProfile(estProfile)

    End Function
#End Region

#Region "KV w/o IC (dap)"

    ''' <summary>
    ''' Non-Fluro DAP layout: the same first five kV and timing entries as the other methods, then
    ''' an Empty slot where the Fluro variant has Pulse Rate, then DAP and DAP rate from the
    ''' DAPChamber.
    ''' </summary>
    Protected Overrides Function ProfileForDapAndDynalyzer() As ViewingProfile
        Dim estProfile = New ViewingProfileData(
            AutomaticProfileName,
            New Guid(AutomaticProfileGuid))

        ' Grouping the nine entries by three columns puts the Empty entries at positions 6 and 9,
        ' the last slot of the second and third groups. This keeps the two DAP readings together
        ' at positions 7 and 8.
        With estProfile.Items
            '#1:KV Avg
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            '#2:KV Peak
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            '#3:Duration
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            '#4:KVP/PPV
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            '#5:FWHM
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            '#6:Empty
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            '#7:DAP
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            '#8:DAP Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            '#9:Empty
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        'set the columns to im mode (3 columns)
        estProfile.ColumnCount = 3
        'set 3 row
        estProfile.RowCount = 3

        ' Nine entries, two of them placeholders, for 3 × 3 = 9 slots.
        Return New ViewingProfile(estProfile)

    End Function

#End Region

#Region "KV w/o IC (dap+fluro)"

    ''' <summary>
    ''' Fluro DAP layout, identical to the non-Fluro DAP method except at positions 6 and 9. Those
    ''' hold Pulse Rate and DAP per pulse instead of Empty placeholders, so no slot is left blank.
    ''' </summary>
    Protected Overrides Function ProfileForDapAndDynalyzerFluro() As ViewingProfile
        Dim estProfile = New ViewingProfileData(
            AutomaticProfileName,
            New Guid(AutomaticProfileGuid))

        ' DoseAreaProductPerPulse at the end is paired with the DAPChamber sensor, not with the
        ' Digitizer that supplies the pulse rate at position 6.
        With estProfile.Items
            '#1:KV Avg
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            '#2:KV Peak
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            '#3:Duration
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            '#4:KVP/PPV
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            '#5:FWHM
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            '#6:Pulse Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            '#7:DAP
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            '#8:DAP Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            '#9:DAP/PPV
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
        End With
        'set the columns to im mode (3 columns)
        estProfile.ColumnCount = 3
        'set 3 row
        estProfile.RowCount = 3

        ' A 3 × 3 grid for nine real measurements, the same shape as the non-Fluro DAP layout, so
        ' switching between the two keeps the grid size.
        Return New ViewingProfile(estProfile)

    End Function

#End Region

#Region "KV and mAs (1x ic)"
    ''' <summary>
    ''' Adds an mA clamp to the ion chamber and Dynalyzer, so the list grows to twelve entries and a
    ''' fourth row. The first nine follow the ion chamber Fluro layout, except that position 6 is
    ''' Empty and position 9 becomes Total Pulse Count.
    ''' </summary>
    Protected Overrides Function ProfileForIcClampAndDynalyzer() As ViewingProfile
        Dim estProfile = New ViewingProfileData(
            AutomaticProfileName,
            New Guid(AutomaticProfileGuid))

        ' Current and CurrentRate come from the mA sensor, while Dose/mAs is filed under the
        ' IonChamber sensor. Changing which sensor supplies a value means editing the sensor in
        ' the triple, not just the item type.
        With estProfile.Items
            '#1:KV Average
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            '#2:KV Peak
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            '#3:Duration
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            '#4:KVP/PPV
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            '#5:FWHM
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            '#6:Empty
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            '#7:Ion Chamber: Dose
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            '#8:Ion Chamber: Dose Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            '#9:Pulse Count
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            '#10:mA
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            '#11:mA Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            '#12:Ion Chamber: Dose/mAs
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
        End With

        'set the columns to 3 columns
        estProfile.ColumnCount = 3
        'set 4 rows
        estProfile.RowCount = 4

        ' 3 columns × 4 rows = 12 slots, matching the twelve entries above with one Empty
        ' placeholder at position 6.
        Return New ViewingProfile(estProfile)

    End Function

#End Region

#Region "KV and mAs (1x ic+fluro)"

    ''' <summary>
    ''' Fluro form of the ion chamber clamp layout. It differs from the non-Fluro method only at
    ''' position 6, which holds Pulse Rate instead of Empty.
    ''' </summary>
    Protected Overrides Function ProfileForIcClampAndDynalyzerFluro() As ViewingProfile
        Dim estProfile = New ViewingProfileData(
            AutomaticProfileName,
            New Guid(AutomaticProfileGuid))

        ' All twelve slots carry a measurement here. Positions 7 to 12 are word for word the same
        ' as in the non-Fluro clamp layout.
        With estProfile.Items
            '#1:KV Average
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            '#2:KV Peak
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            '#3:Duration
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            '#4:KVP/PPV
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            '#5:FWHM
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            '#6:PulseRate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            '#7:Ion Chamber: Dose
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            '#8:Ion Chamber: Dose Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            '#9:Pulse Count
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            '#10:mA
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            '#11:mA Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            '#12:Ion Chamber: Dose/mAs
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
        End With
        'set the columns to 3 columns
        estProfile.ColumnCount = 3
        'set 4 rows
        estProfile.RowCount = 4

        ' Same 3 × 4 grid as the non-Fluro clamp layout, so the two views keep the same shape and
        ' differ only in one slot.
        Return New ViewingProfile(estProfile)

    End Function

#End Region

#Region "KV and mAs (dap)"

    ''' <summary>
    ''' DAP chamber with mA clamp: DAP and DAP rate take the places that ion-chamber dose and dose
    ''' rate have in the clamp layouts. No per-mAs value is listed, so position 12 is an Empty
    ''' placeholder alongside the one at position 6.
    ''' </summary>
    Protected Overrides Function ProfileForDapClampAndDynalyzer() As ViewingProfile
        Dim estProfile = New ViewingProfileData(
            AutomaticProfileName,
            New Guid(AutomaticProfileGuid))

        ' Positions 9 to 11 match the ion chamber clamp layouts, with Total Pulse Count from the
        ' Digitizer and both current values from the mA sensor.
        With estProfile.Items
            '#1:KV Average
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            '#2:KV Peak
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            '#3:Duration
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            '#4:KVP/PPV
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            '#5:FWHM
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            '#6:Empty
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            '#7:DAP
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            '#8:DAP Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            '#9:Pulse Count
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            '#10:mA
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            '#11:mA Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            '#12:Empty
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With

        'set the columns to 3 columns
        estProfile.ColumnCount = 3
        'set 4 rows
        estProfile.RowCount = 4

        ' Twelve entries, two of them Empty, for 3 × 4 = 12 slots.
        Return New ViewingProfile(estProfile)

    End Function

#End Region

#Region "KV and mAs (dap+fluro)"

    ''' <summary>
    ''' The only four-column layout in this file. It adds the Fluro readings, Pulse Rate and DAP per
    ''' pulse, to the DAP clamp set, giving twelve measurements padded with four Empty entries.
    ''' </summary>
    Protected Overrides Function ProfileForDapClampAndDynalyzerFluro() As ViewingProfile
        Dim estProfile = New ViewingProfileData(
            AutomaticProfileName,
            New Guid(AutomaticProfileGuid))

        ' Sixteen items are added here to fill ColumnCount 4 and RowCount 4 set below.
        With estProfile.Items
            '#1:KV Average
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            '#2:KV Peak
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            '#3:Duration
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            '#4:Empty
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            '#5:KVP/PPV
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            '#6:FWHM
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            '#7:Empty
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            '#8:Empty
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            '#9:DAP
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            '#10:DAP Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            '#11:Pulse Count
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            '#12:PulseRate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            '#13:MA
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            '#14:mA Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            '#15:DAP/PPV
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
            '#16:Empty
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With

        'set columns to 4
        estProfile.ColumnCount = 4
        'set 4 rows
        estProfile.RowCount = 4

        ' Grouping by four columns puts the Empty entries at positions 4, 7, 8 and 16. Setting
        ' ColumnCount back to 3 without reordering would regroup every entry after the third and
        ' leave 16 entries for 12 slots.
        Return New ViewingProfile(estProfile)

    End Function

#End Region

#Region "KV and mAs (ICDD)"

    ''' <summary>
    ''' Ion chamber plus dose diode: both sensors report Dose and DoseRate, so the item type alone
    ''' is not unique. The sensor in each triple is what tells the two pairs apart.
    ''' </summary>
    Protected Overrides Function ProfileForICDDAndDynalyzer() As ViewingProfile
        Dim estProfile = New ViewingProfileData(
            AutomaticProfileName,
            New Guid(AutomaticProfileGuid))

        ' Pulse Count moves up to position 6, leaving positions 9 and 12 Empty. In groups of
        ' three, the ion chamber pair (7, 8) and the dose diode pair (10, 11) each start a group.
        With estProfile.Items
            '#1:KV Average
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            '#2:KV Peak
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            '#3:Duration
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            '#4:KVP/PPV
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            '#5:FWHM
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            '#6:Pulse Count
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            '#7:Ion Chamber: Dose
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            '#8:Ion Chamber: Dose Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            '#9:Empty
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            '#10:DoseDiode: Dose
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            '#11:DoseDiode: Dose Rate
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            '#12:Empty
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With

        'set the columns to im mode (3 columns)
        estProfile.ColumnCount = 3
        'set number of rows to 4
        estProfile.RowCount = 4

        ' 3 × 4 = 12 slots for twelve entries, two of them placeholders. No mA entries are listed
        ' even though the grid matches the clamp layouts.
        Return New ViewingProfile(estProfile)

    End Function
#End Region

End Class
End Namespace
