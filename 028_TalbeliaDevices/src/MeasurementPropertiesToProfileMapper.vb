Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

''' <summary>
''' Maps each pairing of measurement mode (Normal, Fluoro, Mammography) and attached sensor set to a
''' default grid layout. Each private GetProfileFor builder returns a new ViewingProfile named
''' "Automatic Profile". Its items are triples of reading type, source sensor and DeviceType, and
''' its size is set by ColumnCount and RowCount. InitProfileMap calls the builders and files their
''' results under mode-plus-sensor keys through AddItem. The two fallback properties return the
''' Normal and Mammography Multi layouts, and CreateDontCareSensors lists sensors that no key in the
''' map mentions.
''' </summary>
Public Class MeasurementPropertiesToProfileMapper
        Inherits Profiles.MeasurementPropertiesToProfileMapper

    ''' <summary>
    ''' All automatic layouts built from this id also share the name "Automatic Profile". The id is
    ''' therefore the same across them and cannot tell one layout from another.
    ''' </summary>
    Const AutomaticProfileGuid = "6FD065F1-5CBD-46A9-BE73-4A0B3626FC50"

#Region "Profile phantoms"

#Region "AGMS"

    ''' <summary>
    ''' Every builder below returns a new profile whose item count equals ColumnCount × RowCount,
    ''' for example 6 = 3 × 2 here. Where the readings fall short of a full grid, an Empty item on
    ''' the Null sensor fills the gap. Registered for Normal + Multi and also returned by
    ''' FallbackProfile.
    ''' </summary>
    Private Function GetProfileForAgms() As ViewingProfile
        ' Each builder starts its own ViewingProfileData, so changing one layout's list cannot
        ' affect another. Only the display name and, in most builders, the id constant are shared,
        ' so neither tells which builder produced a given profile.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            ' A triple is ItemType, the sensor that supplies it, then DeviceType. Here
            ' KiloVoltPeak, Dose, DoseRate and HVL come from Sensors.Multi, while Duration and
            ' TotalPulseCount come from Sensors.Digitizer.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        End With
        ' Every builder sets columns first and rows second. Here 3 columns × 2 rows gives 6 slots
        ' for the six Add calls above. Adding a reading means growing one of these counts or
        ' replacing an Empty filler where one exists.
        data.ColumnCount = 3
        data.RowCount = 2
        ' Both dimensions are assigned before data reaches the ViewingProfile constructor, so the
        ' profile is created from the finished list and grid size.
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Fluoro + Multi. Fluoro layouts add per-pulse readings such as DosePerPulse,
    ''' PulseRate and PulseRepetitionPeriod, which the Normal layouts mostly leave out. 9 readings
    ''' fill 3 × 3.
    ''' </summary>
    Private Function GetProfileForAgmsFluoro() As ViewingProfile
        ' Keeps five of the six Normal + Multi readings, reordered and with HVL dropped. It adds
        ' PeakAverage, DosePerPulse, PulseRepetitionPeriod and PulseRate, giving 5 + 4 = 9.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            ' PeakAverage appears in this layout only; no other builder adds it.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PeakAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            ' PulseRepetitionPeriod and PulseRate are taken from the Digitizer, like Duration and
            ' TotalPulseCount, not from the Multi dose sensor.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRepetitionPeriod, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        End With
        ' 3 × 3 = 9 matches the nine triples exactly, so no Empty filler is needed.
        data.ColumnCount = 3
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Fluoro + Multi + DoseDiode. 12 readings fill 4 × 3.
    ''' </summary>
    Private Function GetProfileForAgmsDDFluro() As ViewingProfile
        ' After KiloVoltPeak and Duration, the Multi dose readings are each followed by their
        ' DoseDiode twin. Dose, DoseRate and DosePerPulse therefore each appear twice in adjacent
        ' positions.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            ' The same ItemType from a second sensor is a separate item. The sensor in the triple
            ' is what tells the Multi and DoseDiode doses apart.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            ' This layout uses KVAverage where the Multi-only fluoro layout uses PeakAverage.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        End With
        ' 4 × 3 = 12 equals the twelve triples above, so no Empty item is added.
        data.ColumnCount = 4
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Fluoro + Multi + DoseDiode + mA. 15 readings plus Empty fill 4 × 4.
    ''' </summary>
    Private Function GetProfileForAgmsDDClampFluro() As ViewingProfile
        ' After KiloVoltPeak come the Digitizer timing readings, then the Multi dose readings with
        ' HVL, then the DoseDiode trio, then Filtration, KVAverage and the two Sensors.mA
        ' readings.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRepetitionPeriod, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            ' Compared with the Multi + DoseDiode fluoro layout, this one adds Filtration,
            ' PulseRepetitionPeriod and the Sensors.mA pair and drops PulseRate. CurrentRate comes
            ' before Current here.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            ' 15 readings plus this blank item give 16 = 4 × 4.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        data.ColumnCount = 4
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Mammography + Multi + DoseDiode + mA. 12 readings fill 3 × 4.
    ''' </summary>
    Private Function GetProfileForAgmsDDClampMammo() As ViewingProfile
        ' This Mammography grid has no per-pulse readings, with no DosePerPulse, PulseRate or
        ' PulseRepetitionPeriod. It uses KVFftAveragekV and DosePermAs from Sensors.Multi instead.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            ' DosePermAs is tied to Sensors.Multi here. The DoseDiode + Sensors.mA layouts without
            ' Multi tie it to the diode instead, so those are different items.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        End With
        ' The grid is 3 columns × 4 rows, taller than wide. That is the reverse of the 4 × 3 used
        ' by the Mammography Multi + DoseDiode layout, though both hold 12 items.
        data.ColumnCount = 3
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Fluoro + Multi + mA. 11 readings plus Empty fill 4 × 3.
    ''' </summary>
    Private Function GetProfileForAgmsClampFluro() As ViewingProfile
        ' Dose sits second, right after KiloVoltPeak. In the other Multi fluoro layouts Duration
        ' comes second.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            ' Current comes before CurrentRate here, the reverse of the Multi + DoseDiode +
            ' Sensors.mA fluoro layout.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' This blank item sits mid-list, so 11 readings plus 1 give 12 = 4 × 3.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            ' The fluoro readings DosePerPulse and PulseRate follow the blank. This layout has no
            ' PulseRepetitionPeriod, and DosePerPulse comes from Multi only.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        End With
        ' Four columns over three rows give the twelve slots that the eleven readings and the
        ' blank occupy.
        data.ColumnCount = 4
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Fluoro + Multi + IonChamber. 12 readings fill 4 × 3.
    ''' </summary>
    Private Function GetProfileForAgmsICFluro() As ViewingProfile
        ' The shape and order match the Multi + DoseDiode fluoro layout, with Sensors.IonChamber
        ' wherever the diode appeared there. The two lists are separate code, so an edit to one is
        ' not carried to the other.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            ' Dose from the IonChamber and Dose from Multi are separate cells because their
            ' sensors differ.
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
        ' Twelve triples fill 4 × 3 with no blank.
        data.ColumnCount = 4
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Fluoro + Multi + IonChamber + mA. 15 readings plus Empty fill 4 × 4.
    ''' </summary>
    Private Function GetProfileForAgmsICClampFluro() As ViewingProfile
        ' Matches the Multi + DoseDiode + Sensors.mA fluoro layout item for item.
        ' Sensors.IonChamber replaces Sensors.DoseDiode in the Dose, DoseRate and DosePerPulse
        ' triples, and the blank is in the same final slot.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRepetitionPeriod, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            ' 15 readings plus this blank item give 16 = 4 × 4.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        ' The grid stays 4 × 4 as in the DoseDiode counterpart, so the blank keeps the item count
        ' at 16.
        data.ColumnCount = 4
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Fluoro + Multi + IonChamber + DoseDiode. 15 readings plus Empty fill 4 × 4.
    ''' </summary>
    Private Function GetProfileForAgmsICDDFluro() As ViewingProfile
        ' The first twelve triples are the same as in the Multi + IonChamber + Sensors.mA fluoro
        ' layout. The DoseDiode trio takes the places of KVAverage, CurrentRate and Current.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRepetitionPeriod, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            ' Dose, DoseRate and DosePerPulse now each come from three sensors, Multi, IonChamber
            ' and DoseDiode. The list groups them by sensor rather than by reading.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            ' 15 readings plus this blank item give 16 = 4 × 4.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        data.ColumnCount = 4
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered under two keys: Fluoro with Multi, IC, DD and mA, and Normal with the same four
    ''' sensors. 15 readings plus Empty fill 4 × 4.
    ''' </summary>
    Private Function GetProfileForAgmsICDDClampFluro() As ViewingProfile
        ' With four sensors but only 16 slots, this layout leaves out Multi Dose and DoseRate,
        ' KVAverage and PulseRate. It keeps Multi's DosePerPulse, HVL and Filtration. Because it
        ' is registered for Normal too, that Normal layout also shows per-pulse readings.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRepetitionPeriod, Sensors.Digitizer, DeviceType))
            ' The Sensors.mA pair sits right after the Digitizer readings here. In the
            ' three-sensor fluoro layouts with Sensors.mA, the pair comes just before the blank
            ' instead.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            ' 15 readings plus this blank item give 16 = 4 × 4.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        ' 4 × 4 for 15 readings and the blank, the same size as the other four-sensor grids.
        data.ColumnCount = 4
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Normal + Multi + IonChamber. 12 readings fill 4 × 3.
    ''' </summary>
    Private Function GetProfileForAgmsIC() As ViewingProfile
        ' The first eight triples are the same as in the Multi + IonChamber fluoro layout. Then
        ' KVFftAveragekV, Filtration and the ratio take the places of the DosePerPulse pair and
        ' PulseRate.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            ' KVFftAveragekV and KVAverage both come from Sensors.Multi yet are different
            ' ItemTypes, so both get their own cell.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            ' A ratio reading attached to the Multi sensor. It appears only in layouts whose keys
            ' hold both Multi and IonChamber.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioAgmsByIC, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        End With
        ' Twelve triples fill 4 × 3 with no blank.
        data.ColumnCount = 4
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Normal + Multi + IonChamber + mA. 12 readings fill 3 × 4.
    ''' </summary>
    Private Function GetProfileForAgmsICClamp() As ViewingProfile
        ' Compared with the Multi + IonChamber layout, this one drops KVAverage, HVL and the
        ' ratio. That makes room for Current, CurrentRate and DosePermAs within the same 12 slots.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' The order differs from the Multi + IonChamber layout. Both dose sensors' readings
            ' come early and Duration sits near the end.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
        End With
        ' The grid is 3 × 4 here, while the Multi + IonChamber layout without Sensors.mA uses 4 ×
        ' 3; both hold 12.
        data.ColumnCount = 3
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Normal + Multi + IonChamber + DoseDiode. 12 readings fill 3 × 4.
    ''' </summary>
    Private Function GetProfileForAgmsICDD() As ViewingProfile
        ' This builder passes its own Guid instead of AutomaticProfileGuid. Its profile carries
        ' the same name as the others but a different id.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid("8D93C909-7667-476D-8518-8D2C881E1BAC"))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            ' KVAverage comes second, directly after KiloVoltPeak. No ratio reading and no
            ' DosePerPulse appear, although both IonChamber and DoseDiode are in this key.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            ' IonChamber and DoseDiode each contribute only Dose and DoseRate, two cells apiece.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        End With
        ' Twelve triples fill 3 × 4.
        data.ColumnCount = 3
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Normal + Multi + DoseDiode. 12 readings fill 4 × 3.
    ''' </summary>
    Private Function GetProfileForAgmsDD() As ViewingProfile
        ' Mirrors the Normal Multi + IonChamber layout triple for triple. DoseDiode takes
        ' IonChamber's place, and DoseRatioAgmsByDD takes DoseRatioAgmsByIC's.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            ' A ratio reading attached to the Multi sensor. It appears only in layouts whose keys
            ' hold both Multi and DoseDiode.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioAgmsByDD, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        End With
        ' Same 4 × 3 as its IonChamber mirror.
        data.ColumnCount = 4
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Normal + Multi + DoseDiode + mA. 9 readings fill 3 × 3.
    ''' </summary>
    Private Function GetProfileForAgmsDDClamp() As ViewingProfile
        ' Holds only nine readings, with no Duration, HVL, Filtration or DosePermAs. The Multi +
        ' Sensors.mA layout without the diode does show Duration, Filtration and DosePermAs.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' DoseDiode contributes only Dose and DoseRate. No Multi-to-DoseDiode ratio appears in
            ' this layout.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
        End With
        ' Nine triples fill 3 × 3 with no blank.
        data.ColumnCount = 3
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Normal + Multi + mA. 9 readings fill 3 × 3.
    ''' </summary>
    Private Function GetProfileForAgmsClamp() As ViewingProfile
        ' The same nine triples in the same order as the Mammography Multi + Sensors.mA layout,
        ' except that Current and CurrentRate trade places.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            ' Unlike the Multi-only Normal layout, this one has neither TotalPulseCount nor HVL.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
        End With
        ' Nine triples fill 3 × 3.
        data.ColumnCount = 3
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function
#End Region

#Region "IC"

    ''' <summary>
    ''' Registered for IonChamber alone in both Normal and Mammography. 6 readings fill 3 × 2.
    ''' </summary>
    Private Function GetProfileForIC() As ViewingProfile
        ' With no Multi sensor in the key, no KiloVoltPeak, HVL or Filtration reading appears. The
        ' IonChamber supplies Dose, DoseRate and Temperature.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.IonChamber, DeviceType))
            ' AirPressure is taken from Sensors.Digitizer, while Temperature comes from
            ' Sensors.IonChamber. Changing either sensor would make the cell a different item.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        End With
        ' Six triples fill 3 × 2.
        data.ColumnCount = 3
        data.RowCount = 2
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Normal with IonChamber + DoseDiode, with or without mA, and for Mammography
    ''' with DoseDiode + IonChamber. 12 readings fill 3 × 4.
    ''' </summary>
    Private Function GetProfileForICDD() As ViewingProfile
        ' Extends the IonChamber-only layout: the same six readings, reordered, plus DoseDiode's
        ' Dose and DoseRate, the ratio and three more Digitizer items, giving 6 + 2 + 1 + 3 = 12.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' A ratio reading attached to the IonChamber. Every key using this builder holds both
            ' IonChamber and DoseDiode.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByDD, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.AirPressure, Sensors.Digitizer, DeviceType))
            ' TriggerLevel and TriggerSensor appear in this layout only.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerSensor, Sensors.Digitizer, DeviceType))
            ' PulseRate is included even though this builder is registered only for Normal and
            ' Mammography keys, never for Fluoro.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
        End With
        ' Twelve triples fill 3 × 4.
        data.ColumnCount = 3
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for DoseDiode + mA in both Normal and Mammography. 6 readings fill 3 × 2.
    ''' </summary>
    Private Function GetProfileForDDAndClamp() As ViewingProfile
        ' The same shape as the IonChamber + Sensors.mA layout, with DoseDiode supplying Dose,
        ' DoseRate and DosePermAs.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            ' DosePermAs is attached to the diode, not to Sensors.mA, even though it follows the
            ' two Sensors.mA readings.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
        End With
        ' Six triples fill 3 × 2.
        data.ColumnCount = 3
        data.RowCount = 2
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for IonChamber + mA in both Normal and Mammography. 6 readings fill 3 × 2.
    ''' </summary>
    Private Function GetProfileForICAndClamp() As ViewingProfile
        ' Differs from the DoseDiode + Sensors.mA layout only in the sensor of the first two
        ' triples and the last one.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
        End With
        ' Six triples fill 3 × 2.
        data.ColumnCount = 3
        data.RowCount = 2
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Fluoro + DoseDiode + mA. 9 readings fill 3 × 3.
    ''' </summary>
    Private Function GetProfileForDDAndClampFluoro() As ViewingProfile
        ' The first six triples equal the Normal DoseDiode + Sensors.mA layout. This fluoro
        ' version appends TotalPulseCount, PulseRate and DosePerPulse to reach 9.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
        End With
        ' Nine triples fill 3 × 3.
        data.ColumnCount = 3
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Fluoro + IonChamber + mA. 9 readings fill 3 × 3.
    ''' </summary>
    Private Function GetProfileForIcAndClampFluoro() As ViewingProfile
        ' Follows the DoseDiode + Sensors.mA fluoro layout exactly, with IonChamber as the dose
        ' sensor in the Dose, DoseRate, DosePermAs and DosePerPulse triples.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
        End With
        ' Nine triples fill 3 × 3.
        data.ColumnCount = 3
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function


#End Region

#Region "Light Sensor"

    ''' <summary>
    ''' Two readings fill a 2 × 1 grid. Registered for the Light sensor alone in both Normal and
    ''' Fluoro.
    ''' </summary>
    Private Function GetProfileForLight() As ViewingProfile
        ' Only Light-sensor readings appear. This is the only builder here with no
        ' Sensors.Digitizer triple at all.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.LuminanceRate, Sensors.Light, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.IlluminanceRate, Sensors.Light, DeviceType))
        End With
        ' 2 × 1 is the smallest grid in this class: a single row of two cells.
        data.ColumnCount = 2
        data.RowCount = 1
        Return New ViewingProfile(data)
    End Function

#End Region


#Region "Since 4.2.1 - Not clear if needed"

    ''' <summary>
    ''' Registered for Fluoro + IonChamber. Every builder in this region is used by InitProfileMap.
    ''' 6 readings fill 3 × 2.
    ''' </summary>
    Private Function GetProfileForICFluro() As ViewingProfile
        ' The same list as the Fluoro DoseDiode layout, with Sensors.IonChamber in the three dose
        ' triples. Compared with the Normal IonChamber layout, Temperature and AirPressure give
        ' way to DosePerPulse and PulseRate.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        End With
        ' Six triples fill 3 × 2.
        data.ColumnCount = 3
        data.RowCount = 2
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Mammography + DoseDiode + IonChamber + mA. 12 readings fill 3 × 4.
    ''' </summary>
    Private Function GetProfileForDDICClamp() As ViewingProfile
        ' The IonChamber gets Dose, DoseRate, DosePermAs, DosePerPulse and Temperature. The diode
        ' gets only Dose and DoseRate, placed last.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Temperature, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            ' No DoseRatioICByDD appears here. The Mammography key with the same two dose sensors
            ' but without Sensors.mA does get one, through GetProfileForICDD.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
        End With
        ' Twelve triples fill 3 × 4.
        data.ColumnCount = 3
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Fluoro with IonChamber + DoseDiode, with or without mA. 9 readings fill 3 ×
    ''' 3.
    ''' </summary>
    Private Function GetProfileForICDDFluro() As ViewingProfile
        ' Per-sensor trios of Dose, DoseRate and DosePerPulse come first, IonChamber then
        ' DoseDiode. The Digitizer readings follow, with Duration last, and no ratio reading
        ' appears.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
        End With
        ' Nine triples fill 3 × 3.
        data.ColumnCount = 3
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for DoseDiode alone in both Normal and Mammography. 4 readings fill 2 × 2.
    ''' </summary>
    Private Function GetProfileForDD() As ViewingProfile
        ' The smallest dose layout. Dose and DoseRate from the diode alternate with Duration and
        ' TotalPulseCount from the Digitizer.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        End With
        ' Four triples fill 2 × 2.
        data.ColumnCount = 2
        data.RowCount = 2
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Fluoro + DoseDiode. 6 readings fill 3 × 2.
    ''' </summary>
    Private Function GetProfileForDDFluoro() As ViewingProfile
        ' Adds DosePerPulse and PulseRate to the Normal DoseDiode readings and moves Duration to
        ' third place.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        End With
        ' Six triples fill 3 × 2.
        data.ColumnCount = 3
        data.RowCount = 2
        Return New ViewingProfile(data)
    End Function


#End Region

#Region "MAMMO"
    ''' <summary>
    ''' Registered for Mammography + Multi and also returned by FallbackProfileMammo. 9 readings
    ''' fill 3 × 3.
    ''' </summary>
    Private Function GetProfileForAgmsMammo() As ViewingProfile
        ' Compared with the Normal Multi layout, this adds Filtration, TubeAnode and TubeFilter.
        ' It keeps HVL, Dose, DoseRate, Duration and TotalPulseCount, giving 6 + 3 = 9.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            ' TubeAnode and TubeFilter appear only in this layout, the one for Mammography +
            ' Multi.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        End With
        ' Nine triples fill 3 × 3.
        data.ColumnCount = 3
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Mammography + Multi + IonChamber. 12 readings fill 4 × 3.
    ''' </summary>
    Private Function GetProfileForAgmsICMammo() As ViewingProfile
        ' The same list, triple for triple, as the Normal Multi + IonChamber layout. The two are
        ' separate builders, so an edit meant for both has to be made in each.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioAgmsByIC, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        End With
        ' Same 4 × 3 as the Normal counterpart.
        data.ColumnCount = 4
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Mammography + Multi + DoseDiode. 12 readings fill 4 × 3.
    ''' </summary>
    Private Function GetProfileForAgmsDDMammo() As ViewingProfile
        ' The same list, triple for triple, as the Normal Multi + DoseDiode layout, including
        ' DoseRatioAgmsByDD. It is kept as a separate builder.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioAgmsByDD, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
        End With
        ' Same 4 × 3 as the Normal counterpart.
        data.ColumnCount = 4
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Mammography + Multi + mA. 9 readings fill 3 × 3.
    ''' </summary>
    Private Function GetProfileForAgmsClampMammo() As ViewingProfile
        ' Has no HVL and no TotalPulseCount. It shares only KiloVoltPeak, Dose, DoseRate, Duration
        ' and Filtration with the Mammography Multi-only layout.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
        End With
        ' Nine triples fill 3 × 3.
        data.ColumnCount = 3
        data.RowCount = 3
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Mammography + Multi + IonChamber + DoseDiode. 15 readings plus Empty fill 4 ×
    ''' 4.
    ''' </summary>
    Private Function GetProfileForAgmsICDDMammo() As ViewingProfile
        ' Identical, triple for triple, to the Fluoro Multi + IonChamber + DoseDiode layout. So
        ' this Mammography grid also shows PulseRepetitionPeriod and three DosePerPulse readings.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRepetitionPeriod, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            ' 15 readings plus this blank item give 16 = 4 × 4.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With
        ' Same 4 × 4 as its Fluoro twin.
        data.ColumnCount = 4
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

    ''' <summary>
    ''' Registered for Mammography + Multi + IonChamber + mA. 12 readings fill 3 × 4.
    ''' </summary>
    Private Function GetProfileForAgmsICClampMammo() As ViewingProfile
        ' The same as the Normal Multi + IonChamber + Sensors.mA layout except that Current and
        ' CurrentRate trade places. It is also used for the four-sensor Mammography key that adds
        ' DoseDiode, yet no DoseDiode triple appears here.
        Dim data As New Profiles.ViewingProfileData("Automatic Profile", New Guid(AutomaticProfileGuid))
        With data.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVFftAveragekV, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
        End With
        ' Twelve triples fill 3 × 4.
        data.ColumnCount = 3
        data.RowCount = 4
        Return New ViewingProfile(data)
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Reads no mode or sensor state, so the non-mammography fallback is always the six-item 3 × 2
    ''' Multi layout, whatever is attached.
    ''' </summary>
    Protected Overrides ReadOnly Property FallbackProfile() As Profiles.ViewingProfile
        Get
            ' Same builder as the Normal + Multi entry. Each Get returns a new instance.
            Return GetProfileForAgms()
        End Get
    End Property

    ''' <summary>
    ''' Always gives the nine-item 3 × 3 Multi layout, the only one with TubeAnode and TubeFilter.
    ''' </summary>
    Protected Overrides ReadOnly Property FallbackProfileMammo() As Profiles.ViewingProfile
        Get
            ' Same builder as the Mammography + Multi entry. Each Get returns a new instance.
            Return GetProfileForAgmsMammo()
        End Get
    End Property

    ''' <summary>
    ''' The device type goes straight to the base class and nothing else is set here. No code in
    ''' this class calls InitProfileMap.
    ''' </summary>
    Sub New(deviceType As DeviceType)
        MyBase.New(deviceType)
    End Sub

    ''' <summary>
    ''' Builds the lookup from measurement mode and attached sensors to the default layout. Each
    ''' GetProfileFor... name below is a call, so every entry gets its own new ViewingProfile, even
    ''' where two keys use the same builder.
    ''' </summary>
    Protected Overrides Function InitProfileMap() As Dictionary(Of Profiles.MeasurementPropertiesToProfileMapper.ModeSensorsTupel, Profiles.ViewingProfile)
        ' A new dictionary is built on every call, and each AddItem below first runs its builder.
        ' One call therefore creates 44 separate ViewingProfile instances.
        Dim result As New Dictionary(Of ModeSensorsTupel, ViewingProfile)

        ' 1) Non Fluoro
        ' 1a) AGMS
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForAgms, Sensors.Multi)
        ' Every Normal Multi key lists Sensors.Multi first. The keys differ only in which of
        ' Sensors.mA, DoseDiode and IonChamber follow.
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForAgmsClamp, Sensors.Multi, Sensors.mA)
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForAgmsDD, Sensors.Multi, Sensors.DoseDiode)
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForAgmsDDClamp, Sensors.Multi, Sensors.DoseDiode, Sensors.mA)
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForAgmsIC, Sensors.Multi, Sensors.IonChamber)
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForAgmsICClamp, Sensors.Multi, Sensors.IonChamber, Sensors.mA)
        ' This Normal key takes the builder used for the Fluoro four-sensor key. Its layout shows
        ' PulseRepetitionPeriod and three DosePerPulse readings and lacks Multi Dose and DoseRate.
        ' Its sensors are listed IonChamber, mA, DoseDiode, unlike the Fluoro entry's IonChamber,
        ' DoseDiode, mA.
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForAgmsICDDClampFluro, Sensors.Multi, Sensors.IonChamber, Sensors.mA, Sensors.DoseDiode)
        ' Uses the one builder with its own Guid, so this entry's profile id differs from every
        ' other entry's.
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForAgmsICDD, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode)
        ' 1b) IC & DD
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForDD, Sensors.DoseDiode)
        ' The same builder is registered again for Mammography. Each registration calls it
        ' separately, so the two entries hold distinct profiles.
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForIC, Sensors.IonChamber)
        ' IonChamber is listed before DoseDiode here. The Mammography entry with the same builder
        ' lists them the other way round.
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForICDD, Sensors.IonChamber, Sensors.DoseDiode)
        ' Reuses the IC + DD builder with the clamp added. Current and CurrentRate get no cell in
        ' this layout.
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForICDD, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA)
        ' 1c) Light 
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForLight, Sensors.Light)

        ' 1d) combined sensors
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForDDAndClamp, Sensors.DoseDiode, Sensors.mA)
        ' This ends the Normal keys. No key lists Sensors.mA alone, in any mode, so that set has
        ' no entry in the map.
        AddItem(result, Measurement.MeasurementCharacteristic.Normal, GetProfileForICAndClamp, Sensors.IonChamber, Sensors.mA)


        ' 2) Fluoro
        ' 2a) AGMS
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForAgmsFluoro, Sensors.Multi)
        ' The eight Fluoro Multi keys each have their own builder. None is shared with Normal
        ' except the four-sensor one.
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForAgmsClampFluro, Sensors.Multi, Sensors.mA)
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForAgmsDDFluro, Sensors.Multi, Sensors.DoseDiode)
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForAgmsDDClampFluro, Sensors.Multi, Sensors.DoseDiode, Sensors.mA)
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForAgmsICFluro, Sensors.Multi, Sensors.IonChamber)
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForAgmsICClampFluro, Sensors.Multi, Sensors.IonChamber, Sensors.mA)
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForAgmsICDDFluro, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode)
        ' The sensor order here is IonChamber, DoseDiode, mA, while the Normal entry with the same
        ' builder lists mA before DoseDiode.
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForAgmsICDDClampFluro, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA)

        ' 2b) IC & DD
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForDDFluoro, Sensors.DoseDiode)
        ' Fluoro IonChamber alone has a fluoro-only builder, unlike Normal and Mammography, which
        ' share GetProfileForIC.
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForICFluro, Sensors.IonChamber)
        ' This builder serves two Fluoro keys, this one and the next, which adds Sensors.mA.
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForICDDFluro, Sensors.IonChamber, Sensors.DoseDiode)
        ' Reuses the IC + DD fluoro builder with the clamp added. Current and CurrentRate get no
        ' cell in this layout.
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForICDDFluro, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA)
        ' 2c) Light 
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForLight, Sensors.Light)

        ' 2d) combined sensors
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForDDAndClampFluoro, Sensors.DoseDiode, Sensors.mA)
        ' Fluoro has its own builders for both two-sensor sets with Sensors.mA. They add pulse
        ' readings to the Normal versions.
        AddItem(result, Measurement.MeasurementCharacteristic.Fluoro, GetProfileForIcAndClampFluoro, Sensors.IonChamber, Sensors.mA)


        ' 3) MAMMO
        ' 3a) AGMS
        AddItem(result, Measurement.MeasurementCharacteristic.Mammography, GetProfileForAgmsMammo, Sensors.Multi)
        ' The Mammography keys are grouped differently here. The Multi + DoseDiode + Sensors.mA
        ' key is registered further down, among the combined-sensor entries.
        AddItem(result, Measurement.MeasurementCharacteristic.Mammography, GetProfileForAgmsICMammo, Sensors.Multi, Sensors.IonChamber)
        AddItem(result, Measurement.MeasurementCharacteristic.Mammography, GetProfileForAgmsDDMammo, Sensors.Multi, Sensors.DoseDiode)
        AddItem(result, Measurement.MeasurementCharacteristic.Mammography, GetProfileForAgmsClampMammo, Sensors.Multi, Sensors.mA)
        AddItem(result, Measurement.MeasurementCharacteristic.Mammography, GetProfileForAgmsICDDMammo, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode)
        AddItem(result, Measurement.MeasurementCharacteristic.Mammography, GetProfileForAgmsICClampMammo, Sensors.Multi, Sensors.IonChamber, Sensors.mA)
        ' The four-sensor Mammography key reuses the Multi + IonChamber + Sensors.mA builder. Its
        ' layout has no DoseDiode reading even though DoseDiode is part of the key.
        AddItem(result, Measurement.MeasurementCharacteristic.Mammography, GetProfileForAgmsICClampMammo, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA)
        ' 3b) IC & DD
        AddItem(result, Measurement.MeasurementCharacteristic.Mammography, GetProfileForDD, Sensors.DoseDiode)
        ' Mammography has no Light entry, so the Light layout is reachable only through the Normal
        ' and Fluoro keys.
        AddItem(result, Measurement.MeasurementCharacteristic.Mammography, GetProfileForIC, Sensors.IonChamber)
        ' DoseDiode is listed first here, the reverse of the Normal IonChamber + DoseDiode entry.
        ' A lookup built in the other order finds this entry only if ModeSensorsTupel ignores
        ' order.
        AddItem(result, Measurement.MeasurementCharacteristic.Mammography, GetProfileForICDD, Sensors.DoseDiode, Sensors.IonChamber)

        ' 3c) combined sensors
        AddItem(result, Measurement.MeasurementCharacteristic.Mammography, GetProfileForDDAndClamp, Sensors.DoseDiode, Sensors.mA)
        AddItem(result, Measurement.MeasurementCharacteristic.Mammography, GetProfileForICAndClamp, Sensors.IonChamber, Sensors.mA)
        ' This is the only Multi key placed in the combined-sensor group of any mode.
        AddItem(result, Measurement.MeasurementCharacteristic.Mammography, GetProfileForAgmsDDClampMammo, Sensors.Multi, Sensors.DoseDiode, Sensors.mA)
        ' The only IonChamber + DoseDiode + Sensors.mA key that gets its own builder. Normal and
        ' Fluoro reuse their IonChamber + DoseDiode builders for that set.
        AddItem(result, Measurement.MeasurementCharacteristic.Mammography, GetProfileForDDICClamp, Sensors.DoseDiode, Sensors.IonChamber, Sensors.mA)

        ' The map holds 44 entries: 15 Normal, 15 Fluoro and 14 Mammography. Each mode covers all
        ' eight sets that include Sensors.Multi.
        Return result
    End Function


    ''' <summary>
    ''' Registers one default layout for a measurement mode plus an exact sensor set. Dictionary.Add
    ''' throws ArgumentException when an equal key is already present, so each mode and sensor
    ''' combination can be registered only once. ModeSensorsTupel's equality decides whether two
    ''' lists holding the same sensors in a different order count as the same key.
    ''' </summary>
    Private Shared Sub AddItem(profiles As Dictionary(Of ModeSensorsTupel, ViewingProfile), characteristic As Measurement.MeasurementCharacteristic, profile As ViewingProfile, ParamArray sensors() As SensorType)
        ' ToList copies the ParamArray into a new list, so the key does not share the caller's
        ' array. A call with no sensors produces a key with an empty list.
        Dim item = New ModeSensorsTupel() With {.SensorMode = characteristic,
                                                .SensorList = sensors.ToList()}
        ' A duplicate key throws here, and nothing in InitProfileMap catches it, so the whole map
        ' build fails and no dictionary is returned.
        profiles.Add(item, profile)
    End Sub

    ''' <summary>
    ''' No key registered in InitProfileMap lists any of these sensors. This holds even though most
    ''' layouts show Duration, pulse count and other readings taken from the Digitizer.
    ''' </summary>
    Protected Overrides Function CreateDontCareSensors() As List(Of SensorType)
        ' A new list is built on each call, so a caller that changes it does not change later
        ' results. Sensors.Null, which every Empty filler triple uses, is among these sensors.
        Return New List(Of SensorType)({Sensors.Digitizer, Sensors.Aux, Sensors.Null, StandardSensorTypes.EmptySensor})
    End Function
End Class
