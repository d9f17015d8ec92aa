Imports System.Collections.ObjectModel
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles
    Partial Public Class MeasureViewProfileMapper
        Inherits ProfileMapper

        ''' <summary>
        ''' Sixteen entries for a 4 × 4 grid: fifteen readings plus one Empty cell. Each profile
        ''' here keeps the item count equal to ColumnCount × RowCount.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDDAndDapCheckFluro() As ViewingProfile
            ' Every profile in this file starts the same way, with the shared AutomaticProfileName
            ' and a Guid parsed from AutomaticProfileGuid. All seven results therefore carry one
            ' name and identity and differ only in their items and grid size. New Guid(String)
            ' throws FormatException if the constant is not in a GUID format.
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            ' The triples carry no cell position, so the order of these Add calls is the only
            ' thing that places each reading in the grid.
            With data.Items
                ' The DAPCheckPlus dose-area-product pair leads the list. The other DapCheck
                ' profiles in this file and in the other partial file open the same way.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                ' Duration from Digitizer takes the third entry here, as it does in every profile
                ' of this file except ProfileForDapDDAndClampFluro, which has no Duration entry.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' HVL from Multi is placed early, as the fourth entry ahead of the DoseDiode
                ' group, rather than with the other Multi readings further down.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' This ratio is keyed to DoseDiode. ProfileForAgmsICDDAndDapCheck keys its ratio
                ' to IonChamber instead.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))
                ' DosePerPulse appears here for DoseDiode and again below for Multi, so three item
                ' types are listed under both sensors.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                ' KVAverage opens the run of Multi readings that follows, which keeps them grouped
                ' after the four DoseDiode entries.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                ' Dose, DoseRate and DosePerPulse already appear above for DoseDiode. The sensor
                ' in each triple is what keeps the two readings apart.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
                ' TotalPulseCount is the thirteenth entry; PulseRate, Filtration and the Empty pad
                ' bring the list to sixteen.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                ' Filtration from Multi appears only here and in
                ' ProfileForAgmsClampAndDapCheckFluro, the two profiles in this file that read
                ' from Multi.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                ' Empty with Sensors.Null pads the list to sixteen entries so the last cell is
                ' filled.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With

            ' Changing either count means adding or removing Empty entries to keep 4 × 4 = 16.
            data.ColumnCount = 4
            ' The counts are plain assignments. Nothing here compares them with data.Items.Count,
            ' so the sixteen-entry match rests only on the Add list above.
            data.RowCount = 4

            ' Each call builds a new ViewingProfileData before wrapping it, so no two calls share
            ' one data object.
            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Sixteen entries for a 4 × 4 grid: fourteen readings plus two Empty cells.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsClampAndDapCheckFluro() As ViewingProfile
            ' Multi is the only dose source here, alongside the mA current readings; there are no
            ' DoseDiode or IonChamber entries.
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                ' Dose and DoseRate from Multi follow KVAverage, the same three-entry run used in
                ' ProfileForAgmsClampAndDapCheck.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                ' HVL comes right after the Multi dose pair here, while
                ' ProfileForAgmsDDAndDapCheckFluro puts it fourth.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                ' Visual Basic ignores identifier case, so Sensors.MA here and mA in the other
                ' partial file spell the same member name.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.MA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.MA, DeviceType))
                ' DosePermAs names Multi because Multi is the only dose source in this list.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
                ' This profile holds the nine readings of ProfileForAgmsClampAndDapCheck plus HVL,
                ' Filtration, TotalPulseCount, PulseRate and DosePerPulse. Nine plus five gives
                ' the fourteen readings here.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                ' DosePerPulse from Multi is the fourteenth and last reading.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
                ' Two Empty entries bring fourteen readings up to sixteen.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
                ' This second pad is the sixteenth entry.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With

            data.ColumnCount = 4
            data.RowCount = 4

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Sixteen entries for a 4 × 4 grid: thirteen readings plus three Empty cells. Dose,
        ''' DoseRate, DosePerPulse and DosePermAs each appear for both IonChamber and DoseDiode.
        ''' </summary>
        Protected Overrides Function ProfileForICDDAndClampFluro() As ViewingProfile
            ' This profile has no dose-area-product readings. The IonChamber dose pair leads, and
            ' Duration still takes the third entry.
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' IonChamber's DosePerPulse sits right after Duration, ahead of the DoseDiode
                ' group. DoseDiode's DosePerPulse sits inside that group as the seventh entry.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.MA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.MA, DeviceType))
                ' The two DosePermAs entries sit side by side with IonChamber first, so swapping
                ' these lines swaps their cells.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                ' TotalPulseCount and PulseRate are the twelfth and thirteenth entries, the last
                ' readings before the three pads.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                ' Three Empty entries bring thirteen readings up to sixteen.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
                ' This third pad is the sixteenth entry.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With

            data.ColumnCount = 4
            data.RowCount = 4

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Twelve entries for a 3 × 4 grid: eleven readings plus one Empty cell.
        ''' </summary>
        Protected Overrides Function ProfileForICDDAndDapCheckFluro() As ViewingProfile
            ' The DAPCheckPlus pair is mixed with both the IonChamber and the DoseDiode dose
            ' pairs, but there are no mA current readings.
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' TriggerSensor and TriggerLevel, both from Digitizer, appear in no other profile
                ' of this document. Here they bracket the two pulse counters.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerSensor, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TriggerLevel, Sensors.Digitizer, DeviceType))
                ' The single pad is the twelfth entry.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With

            ' Three columns here rather than four, so only twelve entries fit and any new reading
            ' displaces the Empty cell.
            data.ColumnCount = 3
            data.RowCount = 4

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Twelve entries for a 3 × 4 grid: eleven readings plus one Empty cell.
        ''' </summary>
        Protected Overrides Function ProfileForICClampAndDapCheckFluro() As ViewingProfile
            ' IonChamber is the only dose source here, so DosePermAs and DosePerPulse below both
            ' name IonChamber.
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.MA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.MA, DeviceType))
                ' TotalPulseCount and PulseRate come before IonChamber's DosePerPulse here.
                ' ProfileForICDDAndClampFluro orders them the other way, with DosePerPulse near
                ' the top.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With

            data.ColumnCount = 3
            data.RowCount = 4

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Twelve readings fill all 3 × 4 cells, so this profile has no Empty padding. Adding a
        ''' reading here also needs a larger ColumnCount or RowCount.
        ''' </summary>
        Protected Overrides Function ProfileForDapDDAndClampFluro() As ViewingProfile
            ' This profile opens with DAPChamber rather than DAPCheckPlus. Unlike every other
            ' profile in this file it has no Duration entry, so the third slot holds
            ' DoseAreaProductPerPulse.
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                ' The per-pulse dose-area product comes from DAPChamber here, whereas
                ' ProfileForDapDDAndDapCheckFluro takes it from DAPCheckPlus.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' DosePermAs follows the DoseDiode pair because DoseDiode is the only dose source
                ' in this list.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.MA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.MA, DeviceType))
                ' DoseAreaProductPermAs, keyed to DAPChamber, appears in no other profile in this
                ' document.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPermAs, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                ' This twelfth reading fills the last cell of the grid.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
            End With

            data.ColumnCount = 3
            data.RowCount = 4

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Twelve entries for a 3 × 4 grid: eleven readings plus one Empty cell. Both DAPCheckPlus
        ''' and DAPChamber supply dose-area-product readings.
        ''' </summary>
        Protected Overrides Function ProfileForDapDDAndDapCheckFluro() As ViewingProfile
            ' The first seven entries match ProfileForDapDDAndDapCheck in the other partial file.
            ' That profile's eight readings plus DoseAreaProductPerPulse, PulseRate and
            ' DosePerPulse give the eleven readings here.
            Dim data = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' Same item types as the first two entries, told apart only by the sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                ' The per-pulse dose-area product comes from DAPCheckPlus, not from DAPChamber.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, DeviceType))
                ' TotalPulseCount is the ninth entry and follows the per-pulse value. PulseRate
                ' and DoseDiode's DosePerPulse come next, making eleven readings.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                ' The single pad is the twelfth entry.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With

            data.ColumnCount = 3
            data.RowCount = 4

            Return New ViewingProfile(data)
        End Function
    End Class
End Namespace
