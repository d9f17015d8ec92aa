' Builds the automatic viewing profiles for AGMS setups that pair a clamp and a Dynalyzer with
' either an ion chamber or a DAP chamber, each in a standard, fluoro and mammo variant. Every
' override follows the same steps: create a ViewingProfileData under the shared automatic name and
' GUID, fill its Items in order with (item type, sensor, DeviceType) triples, set the grid size,
' and wrap the data in a ViewingProfile. In every method the number of items equals ColumnCount
' times RowCount. Where a variant has too few real items, Empty/Null triples pad it out.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles

    Partial Public Class MeasureViewProfileMapper
        Inherits ProfileMapper

#Region "AGMS"

#Region "IC and Clamp"

        ''' <summary>
        ''' Ion chamber standard layout: 12 items on a 3 × 4 grid. Kilovoltage and duration come
        ''' first, then the Multi sensor readings, ion chamber dose, pulse count, tube current and
        ''' dose per mAs.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICClampAndDynalyzer() As ViewingProfile

            ' All six profiles in this file use the same name and GUID, so the identity alone does
            ' not tell them apart. Which layout is used depends on which override gets called.
            Dim profile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            ' The order of the Add calls is the order of Items. Reordering them changes the
            ' sequence the profile holds, not just how the code looks.
            With profile.Items

                ' The Dynalyzer and Multi triples both ask for KVAverage but name different
                ' sensors, so they are separate items and both are kept.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                ' Ion chamber dose and dose rate are the items that the DAP variants swap for
                ' dose-area product and its rate.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                ' Current and CurrentRate are the only items read from the mA sensor. They appear
                ' in all six profiles.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                ' This is the 12th item. With 3 columns and 4 rows (3 × 4 = 12), the list exactly
                ' fills the grid with no Empty padding.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))

            End With

            ' These values must stay in step with the item count above. Adding an item here
            ' without growing the grid would leave the count at 13 against 12 cells.
            profile.ColumnCount = 3
            profile.RowCount = 4

            Return New ViewingProfile(profile)

        End Function

        ''' <summary>
        ''' Fluoro layout of the ion chamber setup: 16 items on a 4 × 4 grid. It adds per-pulse dose
        ''' from both the Multi sensor and the ion chamber, plus pulse rate from the digitizer.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICClampAndDynalyzerFluro() As ViewingProfile

            Dim profile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With profile.Items

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' An Empty item from the Null sensor fills a slot with no measurement behind it.
                ' It counts toward the 16 just like a real item.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                ' DosePerPulse appears twice, once for Multi and once for IonChamber. The sensor
                ' is what keeps the two triples distinct.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))

                ' PulseRate is the 16th item, so the list matches the 4 × 4 grid (4 × 4 = 16) with
                ' one Empty included.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))

            End With

            ' This grid is one column wider than the standard layout. The three per-pulse and rate
            ' items plus the Empty placeholder account for the 4 extra cells (16 − 12).
            profile.ColumnCount = 4
            profile.RowCount = 4

            Return New ViewingProfile(profile)

        End Function

        ''' <summary>
        ''' Mammo layout of the ion chamber setup: 16 items on a 4 × 4 grid. It drops the per-pulse
        ''' items and adds filtration and the tube anode and filter from the Multi sensor.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICClampAndDynalyzerMammo() As ViewingProfile

            Dim profile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With profile.Items

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' As in the fluoro layout, the 4th item is an Empty placeholder from the Null
                ' sensor.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                ' Filtration comes from the Multi sensor, like HVL before it.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))

                ' TubeAnode and TubeFilter are added only in the two mammo layouts.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.IonChamber, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            End With

            ' Count check: 4 + 2 + 2 + 2 + 2 + 2 + 1 + 1 = 16 items, which equals 4 × 4.
            profile.ColumnCount = 4
            profile.RowCount = 4

            Return New ViewingProfile(profile)

        End Function

#End Region 'IC and Clamp

#Region "DAP and Clamp"

        ''' <summary>
        ''' Same list and grid as the ion chamber standard layout, except that dose-area product and
        ''' its rate from the DAP chamber take the place of ion chamber dose and dose rate, and dose
        ''' per mAs comes from the Multi sensor.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapClampAndDynalyzer() As ViewingProfile

            ' Same name and GUID as the ion chamber profiles. A DAP profile and an IC profile are
            ' identified the same way.
            Dim profile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With profile.Items

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                ' The DAP chamber supplies only the dose-area product items. Kilovoltage, dose,
                ' HVL and dose per mAs are still read from the Dynalyzer and Multi sensors.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                ' Dose per mAs is read from Multi because no ion chamber is listed in this layout.
                ' This brings the total to 12.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))

            End With

            ' Count check: 3 + 3 + 2 + 1 + 2 + 1 = 12 items, which equals 3 × 4.
            profile.ColumnCount = 3
            profile.RowCount = 4

            Return New ViewingProfile(profile)

        End Function

        ''' <summary>
        ''' Fluoro layout of the DAP setup: 16 items on a 4 × 4 grid. It adds per-pulse dose from
        ''' Multi and per-pulse dose-area product, and omits dose per mAs.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapClampAndDynalyzerFluro() As ViewingProfile

            Dim profile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With profile.Items

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
                ' DoseAreaProductPerPulse appears only in this fluoro DAP layout. It takes the
                ' place that ion chamber DosePerPulse holds in the IC fluoro layout.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))

                ' The second Empty placeholder replaces the item that has no counterpart here. It
                ' keeps the total at 16.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

            End With

            ' Count check: 4 + 3 + 1 + 3 + 1 + 2 + 2 = 16 items, which equals 4 × 4, with two of
            ' them Empty.
            profile.ColumnCount = 4
            profile.RowCount = 4

            Return New ViewingProfile(profile)

        End Function

        ''' <summary>
        ''' Mammo layout of the DAP setup: 16 items on a 4 × 4 grid. It carries the same
        ''' mammo-specific items as the IC mammo layout, but with dose-area product in place of ion
        ''' chamber dose and no dose per mAs.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapClampAndDynalyzerMammo() As ViewingProfile

            Dim profile As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With profile.Items

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                ' The 4th item is Empty, the same as in every 4-column layout in this file.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))

                ' This Empty fills the slot after the pulse count. Without it the list would hold
                ' 15 items against 16 cells.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

                ' Here the tube anode and filter are the last two items, whereas the IC mammo
                ' layout places them before the current readings.
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
                Call .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))

            End With

            ' Count check: 4 + 2 + 2 + 2 + 1 + 1 + 2 + 2 = 16 items, which equals 4 × 4.
            profile.ColumnCount = 4
            profile.RowCount = 4

            Return New ViewingProfile(profile)

        End Function

#End Region 'DAP and Clamp

#End Region 'AGMS

    End Class

End Namespace
