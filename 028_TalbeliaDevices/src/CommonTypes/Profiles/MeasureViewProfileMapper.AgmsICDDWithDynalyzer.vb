' Builds six automatic viewing profiles for setups that combine an ion chamber or DAP chamber with
' a dose diode, a Dynalyzer and a digitizer. Each set comes in three forms: a base form, one that
' adds pulse-rate and per-pulse items, and one that adds a blank spacer, filtration and tube
' items. Every override follows the same steps. It creates a ViewingProfileData under the shared
' automatic name and GUID, appends measurement item triples in slot order, sets the column and row
' counts, and wraps the result in a ViewingProfile. In every method the number of triples added
' equals ColumnCount times RowCount.
Option Strict On
Option Explicit On

Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles
    Partial Public Class MeasureViewProfileMapper
        Inherits ProfileMapper



        ''' <summary>
        ''' Nine active items plus three under the unused heading make twelve triples, which exactly
        ''' fills the 3 by 4 grid set below.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICDDAndDynalyzer() As ViewingProfile
            ' All six profiles use the same AutomaticProfileName and GUID, so they share one
            ' identity and differ only in their items and grid size.
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType)) 'KV'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType)) 'kvp
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType)) 'Integration time
                ' Dose and DoseRate each appear twice here, once for IonChamber and once for
                ' DoseDiode; the sensor field is what keeps each pair of entries distinct.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, Me.DeviceType)) 'Dose,'IC'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, Me.DeviceType)) 'Dose rate, 'IC'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType)) ' Total Pulse Count
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType)) 'Dose'DD'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType)) 'Dose rate'DD'
                ' The ratio of ion-chamber dose to the AGMS reading is keyed to IonChamber,
                ' whereas the DAP profiles use DoseRatioDDByAgms on the DoseDiode.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByAgms, Sensors.IonChamber, Me.DeviceType))

                ' Unused items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType)) 'KV Average 'mobile'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType)) 'Dose cumulative 'mobile'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType)) 'HVL
            End With

            ' 3 columns by 4 rows gives 12 cells, matching the 12 triples above, unused ones
            ' included; adding or removing an item without changing these counts breaks that
            ' match.
            viewingProfileData.ColumnCount = 3
            viewingProfileData.RowCount = 4
            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' This is the base ion-chamber list with PulseRate and per-pulse dose for both chambers
        ''' added, giving twelve active plus four unused items, sixteen in total.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICDDAndDynalyzerFluro() As ViewingProfile
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType)) 'KV'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType)) 'kvp
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType)) 'Integration  time
                ' PulseRate comes from the Digitizer, like Duration and TotalPulseCount, not from
                ' a dose sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType)) 'Pulse rate
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, Me.DeviceType)) 'Dose'IC'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, Me.DeviceType)) 'Dose Rate'IC'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, Me.DeviceType)) 'DPP'IC'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType)) 'TPC'Dig'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType)) 'Dose'DD'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType)) 'Dose Rate'DD'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType)) 'DPP'DD'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByAgms, Sensors.IonChamber, Me.DeviceType))

                ' Unused items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType)) 'KV Average 'mobile' (unused)
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType)) 'Dose 'mobile' (unused)
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, Me.DeviceType)) 'DPP 'mobile' (unused)
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType)) ' HVL

            End With

            ' Widened to four columns: 4 by 4 gives 16 cells for the 16 triples, where the
            ' three-column base holds only 12.
            viewingProfileData.ColumnCount = 4
            viewingProfileData.RowCount = 4
            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' Drops the pulse items and adds a blank spacer and Filtration, with TubeAnode and
        ''' TubeFilter among the unused entries; eleven active items, spacer included, plus five
        ''' unused make sixteen.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICDDAndDynalyzerMammo() As ViewingProfile
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType)) 'KV '
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType)) 'kvp
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType)) 'Integration  time
                ' Empty with the Null sensor fills the fourth slot without a reading, so Dose and
                ' every later item start one slot further on. Removing it shifts them all back by
                ' one and leaves fifteen triples, one short of the 4 by 4 grid.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, Me.DeviceType)) ' dummy to force blank space
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, Me.DeviceType)) 'Dose'IC'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, Me.DeviceType)) 'Dose Rate'IC'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType)) 'TPC'Digitizer'
                ' Filtration is read from the Multi sensor, the same source as the HVL, TubeAnode
                ' and TubeFilter entries in the unused group.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType)) 'Dose'DD'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType)) 'Dose Rate'DD'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioICByAgms, Sensors.IonChamber, Me.DeviceType))

                ' Unused items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType)) ' HVL
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, Me.DeviceType))
            End With

            ' Sixteen triples, counting the spacer and the five unused items, fill the 4 by 4 grid
            ' exactly.
            viewingProfileData.ColumnCount = 4
            viewingProfileData.RowCount = 4
            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' This has the same shape as the ion-chamber base profile, but DoseAreaProduct and its
        ''' rate from the DAPChamber replace ion-chamber dose and dose rate. Nine active plus three
        ''' unused items fill a 3 by 4 grid.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapDDAndDynalyzer() As ViewingProfile
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType)) 'KV
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType)) 'kvp
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType)) 'Integration time
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType)) 'Dose 'DAP'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType)) 'Dose rate 'DAP'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType)) ' Datyn only
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType)) 'Dose'DD'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType)) 'Dose Rate'DD'
                ' This ratio is DoseRatioDDByAgms on the DoseDiode, because this list has no
                ' IonChamber entry to key an ion-chamber ratio to.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, Me.DeviceType))

                ' Unused items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType)) 'KV Average Mobile
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType)) 'Dose Cumulative 'multi'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType)) 'HVL
            End With

            ' Twelve triples for twelve cells, as in the ion-chamber base profile.
            viewingProfileData.ColumnCount = 3
            viewingProfileData.RowCount = 4
            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' This is the DAP counterpart of the pulse-item profile. It adds PulseRate,
        ''' DoseAreaProductPerPulse and the dose-diode DosePerPulse, giving twelve active plus four
        ''' unused items.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapDDAndDynalyzerFluro() As ViewingProfile
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType)) 'KV
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType)) 'kvp
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType)) 'Integration time
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, Me.DeviceType)) 'Pulse Rate
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType)) 'Dose 'DAP'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType)) 'Dose Rate 'DAP'
                ' The DAP chamber's per-pulse value uses its own item type,
                ' DoseAreaProductPerPulse, alongside DoseAreaProduct and DoseAreaProductRate,
                ' rather than DosePerPulse.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, Me.DeviceType)) 'DPP 'DAP' (BMD-129)
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType)) ' Datyn only
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType)) 'Dose 'DD'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType)) 'Dose Rate 'DD'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, Me.DeviceType)) 'DPP 'DD' (BMD-129)
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, Me.DeviceType))

                ' Unused items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType)) 'KV Average (Mobile)
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType)) 'Dose (Mobile)
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, Me.DeviceType)) 'DPP (Mobile)
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType)) 'HVL

            End With

            ' Sixteen triples fill the 4 by 4 grid.
            viewingProfileData.ColumnCount = 4
            viewingProfileData.RowCount = 4
            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' This is the DAP counterpart of the spacer-and-filtration profile. It keeps the same
        ''' spacer, Filtration and unused tube items, with DAP chamber readings and the dose-diode
        ''' ratio.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapDDAndDynalyzerMammo() As ViewingProfile
            Dim viewingProfileData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items

                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, Me.DeviceType)) 'KV '
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, Me.DeviceType)) 'kvp
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, Me.DeviceType)) 'Integration  time
                ' The spacer sits in the fourth slot as in the ion-chamber version, so both lists
                ' line up slot for slot apart from the chamber readings and the ratio.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, Me.DeviceType)) ' dummy to force blank space
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, Me.DeviceType)) 'Dose'DAP'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, Me.DeviceType)) 'Dose Rate'DAP'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, Me.DeviceType)) 'TPC'Digitizer'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, Me.DeviceType)) 'Dose'DD'
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, Me.DeviceType)) 'Dose Rate'DD
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, Me.DeviceType))

                ' Unused items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, Me.DeviceType)) ' HVL
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, Me.DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, Me.DeviceType))
            End With

            ' Eleven active items, spacer included, plus five unused make sixteen, filling the 4
            ' by 4 grid.
            viewingProfileData.ColumnCount = 4
            viewingProfileData.RowCount = 4
            Return New ViewingProfile(viewingProfileData)
        End Function

    End Class
End Namespace
