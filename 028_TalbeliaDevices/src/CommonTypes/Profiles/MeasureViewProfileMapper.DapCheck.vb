' Builds the automatic viewing profile for each supported sensor combination, with one overriding
' function per combination. Every function follows the same steps: it creates a ViewingProfileData
' under the shared automatic name and Guid, appends MeasurementItemIdentifierTriple entries that
' pair an item type with the sensor supplying it and the current DeviceType, sets a column and row
' count, and wraps the result in a ViewingProfile. In each function here the number of items
' equals ColumnCount times RowCount, and Empty/Null entries pad a grid where the real measurements
' fall short. Each call builds a new profile object, so no state carries over between calls.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles

    Partial Public Class MeasureViewProfileMapper
        Inherits ProfileMapper

        ''' <summary>
        ''' This is the largest layout here, with twelve items in a 4 by 3 grid. It mixes the Multi
        ''' sensor's readings with mA current, the DAPChamber dose-area product and Digitizer
        ''' timing. Adding or removing an item without adjusting ColumnCount or RowCount would break
        ''' the match between item count and cell count that every method in this class keeps.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDAPClampMammo() As ViewingProfile

            ' Every method passes the same AutomaticProfileName and a Guid built from
            ' AutomaticProfileGuid. The profile's identity therefore does not depend on which
            ' sensor combination is active; only the item list and the grid size differ.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            ' Each triple holds item type, sensor and DeviceType. Because the sensor is part of
            ' the triple, the same item type can appear more than once when different sensors
            ' report it, as in the combined DAP layouts further down.
            With data.Items
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KiloVoltPeak, AccuGold.Definitions.Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.Multi, DeviceType))
                ' Current and CurrentRate are paired with the mA sensor in every method that lists
                ' them.
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Current, AccuGold.Definitions.Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TotalPulseCount, AccuGold.Definitions.Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVPPV, AccuGold.Definitions.Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.CurrentRate, AccuGold.Definitions.Sensors.mA, DeviceType))
                ' Duration and TotalPulseCount are paired with the Digitizer sensor in every
                ' method here, never with the measuring sensor itself.
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Filtration, AccuGold.Definitions.Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DosePermAs, AccuGold.Definitions.Sensors.Multi, DeviceType))
            End With
            ' The twelve items fill 4 × 3 = 12 cells, so each cell holds exactly one item.
            data.ColumnCount = 4
            data.RowCount = 3
            Return New ViewingProfile(data)

        End Function

        ''' <summary>
        ''' This current-only layout draws its six items from the mA sensor and the Digitizer, with
        ''' no dose or DAP readings, and fills 3 × 2 = 6 cells.
        ''' </summary>
        Protected Overrides Function ProfileForClamp() As ViewingProfile
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Current, AccuGold.Definitions.Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.CurrentRate, AccuGold.Definitions.Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, DeviceType))
                ' Among the layouts in this class, CurrentPerPulse and PulseRate appear only here.
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.CurrentPerPulse, AccuGold.Definitions.Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TotalPulseCount, AccuGold.Definitions.Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.PulseRate, AccuGold.Definitions.Sensors.Digitizer, DeviceType))
            End With
            data.ColumnCount = 3
            data.RowCount = 2
            Return New ViewingProfile(data)

        End Function

        ''' <summary>
        ''' This layout serves the DAPCheckPlus sensor alone. DAP, DAP rate and Temperature are
        ''' paired with DAPCheckPlus, while Duration, AirPressure and TotalPulseCount are paired
        ''' with the Digitizer. The six items fill 3 × 2 = 6 cells.
        ''' </summary>
        Protected Overrides Function ProfileForDAPCheckPlusSensor() As ViewingProfile

            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Temperature, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.AirPressure, AccuGold.Definitions.Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TotalPulseCount, AccuGold.Definitions.Sensors.Digitizer, DeviceType))
            End With
            data.ColumnCount = 3
            data.RowCount = 2
            Return New ViewingProfile(data)

        End Function

        ''' <summary>
        ''' This layout combines the Multi sensor with DAPCheckPlus. The DAPCheckPlus DAP, DAP rate
        ''' and Digitizer Duration come first, then five Multi and Digitizer items, then Filtration,
        ''' for nine items in all.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsAndDapCheck() As ViewingProfile

            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.Multi, DeviceType))
                ' HVL and KVAverage are paired with the Multi sensor in every method in this
                ' class.
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.HVL, AccuGold.Definitions.Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TotalPulseCount, AccuGold.Definitions.Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Filtration, AccuGold.Definitions.Sensors.Multi, DeviceType))
            End With
            ' The nine items fill 3 × 3 = 9 cells.
            data.ColumnCount = 3
            data.RowCount = 3
            Return New ViewingProfile(data)

        End Function

        ''' <summary>
        ''' This layout combines the ion chamber with DAPCheckPlus. It opens with the same three
        ''' items as ProfileForDAPCheckPlusSensor, then adds IonChamber Dose and DoseRate and the
        ''' Digitizer pulse count, for six items in a 3 × 2 grid.
        ''' </summary>
        Protected Overrides Function ProfileForICAndDapCheck() As ViewingProfile

            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TotalPulseCount, AccuGold.Definitions.Sensors.Digitizer, DeviceType))
            End With
            data.ColumnCount = 3
            data.RowCount = 2
            Return New ViewingProfile(data)

        End Function


        ''' <summary>
        ''' This layout has two dose-area sources at once. DAPChamber and DAPCheckPlus each
        ''' contribute DoseAreaProduct and DoseAreaProductRate, and the sensor in each triple keeps
        ''' the two pairs separate. That gives five real items.
        ''' </summary>
        Protected Overrides Function ProfileForDapAndDapCheck() As ViewingProfile

            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                ' The Empty item on the Null sensor pads the list to six so it fills the 3 × 2
                ' grid. Removing it would leave five items for six cells.
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Empty, AccuGold.Definitions.Sensors.Null, DeviceType))
            End With
            data.ColumnCount = 3
            data.RowCount = 2
            Return New ViewingProfile(data)

        End Function


        ''' <summary>
        ''' This dose-diode layout mirrors ProfileForICAndDapCheck item for item, with DoseDiode in
        ''' place of IonChamber for Dose and DoseRate. Its six items fill 3 × 2 = 6 cells.
        ''' </summary>
        Protected Overrides Function ProfileForDDAndDapCheck() As ViewingProfile

            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TotalPulseCount, AccuGold.Definitions.Sensors.Digitizer, DeviceType))
            End With
            data.ColumnCount = 3
            data.RowCount = 2
            Return New ViewingProfile(data)

        End Function

        ''' <summary>
        ''' This layout combines the clamp with DAPCheckPlus. It keeps the DAPCheckPlus opening,
        ''' then adds mA Current and CurrentRate. With only five real items, an Empty/Null entry
        ''' takes the sixth cell of the 3 × 2 grid.
        ''' </summary>
        Protected Overrides Function ProfileForClampAndDapCheck() As ViewingProfile

            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Current, AccuGold.Definitions.Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.CurrentRate, AccuGold.Definitions.Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Empty, AccuGold.Definitions.Sensors.Null, DeviceType))
            End With
            data.ColumnCount = 3
            data.RowCount = 2
            Return New ViewingProfile(data)

        End Function

        ''' <summary>
        ''' This layout combines the Multi sensor, the ion chamber and DAPCheckPlus. Dose appears
        ''' twice, once from IonChamber and once from Multi, and the two are separate entries
        ''' because their sensors differ.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICAndDapCheck() As ViewingProfile

            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.IonChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.TotalPulseCount, AccuGold.Definitions.Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.HVL, AccuGold.Definitions.Sensors.Multi, DeviceType))

            End With
            ' The nine items, ending with HVL, fill 3 × 3 = 9 cells.
            data.ColumnCount = 3
            data.RowCount = 3
            Return New ViewingProfile(data)

        End Function

        ''' <summary>
        ''' This layout combines the Multi sensor, DAPChamber and DAPCheckPlus. It keeps both DAP
        ''' sources in the same order as ProfileForDapAndDapCheck, but the sixth slot holds Multi
        ''' DoseRate instead of padding. KVAverage, Dose and HVL then complete the nine items.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapAndDapCheck() As ViewingProfile

            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.Multi, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.HVL, AccuGold.Definitions.Sensors.Multi, DeviceType))

            End With
            ' Here 3 × 3 = 9 matches the item count, so no Empty entry is needed.
            data.ColumnCount = 3
            data.RowCount = 3
            Return New ViewingProfile(data)

        End Function

        ''' <summary>
        ''' This layout combines the Multi sensor, the dose diode and DAPCheckPlus. Dose and
        ''' DoseRate each appear twice, once for DoseDiode and once for Multi. Unlike
        ''' ProfileForAgmsICAndDapCheck, it has no TotalPulseCount entry.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDDAndDapCheck() As ViewingProfile

            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            With data.Items
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProduct, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseAreaProductRate, AccuGold.Definitions.Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Duration, AccuGold.Definitions.Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.DoseDiode, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.HVL, AccuGold.Definitions.Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.KVAverage, AccuGold.Definitions.Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.Dose, AccuGold.Definitions.Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(AccuGold.Definitions.ItemTypes.DoseRate, AccuGold.Definitions.Sensors.Multi, DeviceType))
            End With
            ' Three DAPCheckPlus/Digitizer items, two DoseDiode items and four Multi items make
            ' nine, filling 3 × 3 = 9 cells.
            data.ColumnCount = 3
            data.RowCount = 3
            Return New ViewingProfile(data)

        End Function


    End Class

End Namespace
