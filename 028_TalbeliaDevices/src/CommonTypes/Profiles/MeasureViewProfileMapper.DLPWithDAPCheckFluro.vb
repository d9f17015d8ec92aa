' Builds the automatic viewing profiles for sensor setups that combine DAPCheckPlus, DLPChamber
' and Digitizer readings with optional Multi, DoseDiode or mA sensors, one override per
' combination. Every method follows the same recipe: create a ViewingProfileData under the shared
' automatic name and GUID, append MeasurementItemIdentifierTriple entries tagged with the mapper's
' DeviceType, set the grid size, and wrap the data in a new ViewingProfile. The order of the Add
' calls is the order the items are stored. In every method the column count times the row count
' equals the number of items, with Empty/Null triples padding any spare cells. Nothing is cached,
' so each call returns a fresh profile.
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.BuildingBlocks.Licensing
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles
    Partial Public Class MeasureViewProfileMapper
        Inherits ProfileMapper

#Region "Automatic Profile"

        ''' <summary>
        ''' Nine items fill a 3 by 3 grid. They are the core set (DAP, DAP rate, duration, DLP, DLP
        ''' rate, pulse count, pulse rate), plus DAP per pulse, plus one Empty/Null triple for the
        ''' ninth cell.
        ''' </summary>
        Protected Overrides Function ProfileForDLPAndDAPCheckFluro() As ViewingProfile
            ' Every profile in this region is created with the same name and GUID, so they share
            ' an identity and differ only in items and grid size. New Guid throws if
            ' AutomaticProfileGuid is not a well-formed GUID string.
            Dim viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items
                ' Each triple names what is measured, which sensor supplies it, and the device.
                ' DeviceType comes from the mapper, so all entries in a profile carry the same
                ' device.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, DeviceType))
                ' Pads the list to nine entries to match 3 x 3. Removing it, or adding a real item
                ' without changing the grid, would leave the item count and the grid size out of
                ' step.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            ' ColumnCount times RowCount matches the number of items added above: 3 x 3 = 9.
            viewingProfileData.ColumnCount = 3
            viewingProfileData.RowCount = 3

            ' Wraps the completed data only after the items and grid size are set, and returns a
            ' new profile on every call.
            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' Adds five Multi sensor items (HVL, kV average, dose, dose rate, dose per pulse) in place
        ''' of DAP per pulse. That brings the count to exactly twelve, which is 3 x 4, so no Empty
        ''' padding is needed here.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPAndDAPCheckFluro() As ViewingProfile
            Dim viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            End With
            viewingProfileData.ColumnCount = 3
            ' Four rows because 12 items divided over 3 columns gives 4.
            viewingProfileData.RowCount = 4

            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' Uses the core set plus DAP per pulse, with DoseDiode dose, dose rate and dose per pulse
        ''' added. That gives eleven real items, so one Empty/Null triple brings the list to 12 for
        ''' the 3 x 4 grid.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDAndDAPCheckFluro() As ViewingProfile
            Dim viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                ' Dose and DoseRate here come from the DoseDiode sensor. The sensor field is what
                ' separates them from the Multi readings of the same item type in the other
                ' profiles.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                ' Single padding entry filling the twelfth cell.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            viewingProfileData.ColumnCount = 3
            viewingProfileData.RowCount = 4


            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' Adds mA current and current rate, and swaps DAP per pulse for DLP per pulse. Ten real
        ''' items need two Empty/Null triples to reach 3 x 4 = 12.
        ''' </summary>
        Protected Overrides Function ProfileForDLPClampAndDAPCheckFluro() As ViewingProfile
            Dim viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPerPulse, Sensors.DLPChamber, DeviceType))
                ' The two padding triples are identical and serve only to fill the last two cells
                ' of the grid.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            viewingProfileData.ColumnCount = 3
            viewingProfileData.RowCount = 4

            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' Combines Multi and DoseDiode items: fifteen real entries plus one Empty make 16 for the
        ''' wider 4 x 4 grid. Pulse count moves up to fourth place, so DAP, DAP rate, duration and
        ''' pulse count are the first four entries, one per column.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPDDAndDAPCheckFluro() As ViewingProfile
            Dim viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                ' Dose and DoseRate appear twice in this list, once from Multi and once from
                ' DoseDiode, and the two triples differ only by sensor. DoseRatioDDByAgms just
                ' below is also tagged with the DoseDiode sensor.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))
                ' Filtration from the Multi sensor is the last real item; the Empty triple after
                ' it fills cell 16.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            ' Four columns: 16 items divided by 4 gives 4 rows.
            viewingProfileData.ColumnCount = 4
            viewingProfileData.RowCount = 4

            Return New ViewingProfile(viewingProfileData)
        End Function

        ''' <summary>
        ''' Starts with the same eleven entries as the Multi and DoseDiode profile above. It then
        ''' adds mA current, current rate, a Multi dose per mAs and filtration instead of the
        ''' DoseDiode items. Fifteen real items plus one Empty fill the 4 x 4 grid.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDLPClampAndDAPCheckFluro() As ViewingProfile
            Dim viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' Dose per mAs is taken from the Multi sensor here, whereas the DoseDiode and mA
                ' profile below takes it from DoseDiode.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            ' Same 4 x 4 grid as the previous method, since both lists hold 16 entries.
            viewingProfileData.ColumnCount = 4
            viewingProfileData.RowCount = 4

            Return New ViewingProfile(viewingProfileData)

        End Function

        ''' <summary>
        ''' Shares its first seven entries with the two profiles above. It then adds DoseDiode dose
        ''' items, mA current and DLP per mAs. Fourteen real items leave two cells, which Empty/Null
        ''' triples fill to reach 4 x 4.
        ''' </summary>
        Protected Overrides Function ProfileForDLPDDClampAndDAPCheckFluro() As ViewingProfile
            Dim viewingProfileData = New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
            With viewingProfileData.Items
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
                ' DLP per mAs is tagged with the DLPChamber sensor, not mA. It is the only place
                ' in this region that lists this item type.
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductPermAs, Sensors.DLPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            End With
            ' The grid must still match the list: 4 x 4 = 16, counting both padding entries.
            viewingProfileData.ColumnCount = 4
            viewingProfileData.RowCount = 4

            Return New ViewingProfile(viewingProfileData)
        End Function

#End Region
    End Class
End Namespace
