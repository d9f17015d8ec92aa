' Builds the default automatic viewing profiles for device setups that pair an AGMS ion chamber or
' DAP chamber with a Dynalyzer, each in a general, fluoroscopy and mammography variant. Each
' override fills a fresh ViewingProfileData with an ordered list of item, sensor and device-type
' triples, sets a grid size whose cell count matches the list length, and wraps the data in a
' ViewingProfile. All six share the inherited AutomaticProfileName, AutomaticProfileGuid and
' DeviceType, so they differ only in their items and grid shape. The base ProfileMapper decides
' which override is called.
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types


Namespace CommonTypes.Profiles
Partial Public Class MeasureViewProfileMapper
    Inherits ProfileMapper


#Region "Default Automatic Profiles"
    ''' <summary>
    ''' Twelve items fill a 3-column by 4-row grid, one item per cell. Dynalyzer voltage readings
    ''' and Digitizer timing come first, then ion chamber dose, then the Multi sensor's readings.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICAndDynalyzer() As ViewingProfile
        ' Every profile in this file uses the same name and GUID. A caller telling the results
        ' apart by identity alone cannot distinguish which setup built them.
        Dim vpData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With vpData.Items
            ' Order matters: the position in this list is the item's position in the profile, so
            ' inserting or removing an entry shifts every item after it.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            ' The Empty item on the Null sensor holds a slot with no measurement. It keeps the
            ' three ion chamber items together and lines them up after it.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' The same item type can appear under a different sensor. KVAverage here is the Multi
            ' sensor's reading, separate from the Dynalyzer one at the top.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        End With
        ' ColumnCount times RowCount is 3 × 4 = 12, matching the twelve items added above. Adding
        ' an item without growing the grid would leave it without a cell.
        vpData.ColumnCount = 3
        vpData.RowCount = 4

        Return New ViewingProfile(vpData)
    End Function

    ''' <summary>
    ''' The fluoroscopy variant adds PulseRate and per-pulse dose items, so it grows to sixteen
    ''' entries. Two Empty padding slots let those entries line up in a wider grid.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICAndDynalyzerFluro() As ViewingProfile
        Dim vpData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With vpData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            ' With four columns, this Empty slot ends the first group of four. KVPPV then starts
            ' the next group instead of following Duration directly.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            ' PulseRate takes the slot that the non-fluoro profile leaves to its padding. The
            ' Digitizer supplies it, like the other timing items.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            ' DosePerPulse appears twice: here from the ion chamber and again below from the Multi
            ' sensor. Each triple is a separate item because its sensor differs.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        End With
        ' 4 × 4 = 16 cells, one for each of the sixteen items added in this method.
        vpData.ColumnCount = 4
        vpData.RowCount = 4

        Return New ViewingProfile(vpData)
    End Function

    ''' <summary>
    ''' The mammography variant drops the pulse-rate and per-pulse items and keeps TotalPulseCount
    ''' in the padded second group. It then adds Filtration, TubeAnode and TubeFilter from the Multi
    ''' sensor, for sixteen items in a 4 × 4 grid.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsICAndDynalyzerMammo() As ViewingProfile
        Dim vpData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With vpData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.IonChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.IonChamber, DeviceType))
            ' The Multi sensor's items run in a different order here than in the other variants,
            ' with Filtration first and Dose before KVAverage. Reordering them moves them to
            ' different cells.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))
        End With
        ' Sixteen items again, matching the 4 × 4 grid.
        vpData.ColumnCount = 4
        vpData.RowCount = 4

        Return New ViewingProfile(vpData)
    End Function

    ''' <summary>
    ''' This matches the ion chamber profile slot for slot, except that the chamber group uses the
    ''' DAPChamber. Its dose-area-product items take the place of Dose and DoseRate, keeping twelve
    ''' items in a 3 × 4 grid.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDapAndDynalyzer() As ViewingProfile
        Dim vpData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With vpData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            ' DoseAreaProduct and its rate occupy the cells that Dose and DoseRate from the ion
            ' chamber hold in the ion chamber profile. The Multi sensor's Dose further down
            ' remains.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        End With
        ' Twelve items for 3 × 4 cells, as in the ion chamber version.
        vpData.ColumnCount = 3
        vpData.RowCount = 4

        Return New ViewingProfile(vpData)
    End Function

    ''' <summary>
    ''' This is the fluoroscopy layout with the DAPChamber standing in for the ion chamber. Its
    ''' sixteen items keep the same two Empty padding slots and the same Multi sensor group.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDapAndDynalyzerFluro() As ViewingProfile
        Dim vpData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With vpData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.PulseRate, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            ' This is the per-pulse item from the DAPChamber, in the cell where the ion chamber
            ' profile has DosePerPulse. The Multi sensor's DosePerPulse stays below.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductPerPulse, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePerPulse, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        End With
        ' 4 × 4 = 16, one cell for each item above.
        vpData.ColumnCount = 4
        vpData.RowCount = 4

        Return New ViewingProfile(vpData)
    End Function

    ''' <summary>
    ''' This is the mammography layout with DAPChamber dose-area items in place of the ion chamber
    ''' dose items. The padding slots and the Multi sensor's Filtration, tube and HVL items keep the
    ''' same positions.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDapAndDynalyzerMammo() As ViewingProfile
        Dim vpData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))
        With vpData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KiloVoltPeak, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVPPV, Sensors.Dynalyzer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.FullWidthHalfMax, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, DeviceType))
            ' The Multi sensor group keeps the mammography order with Filtration first, matching
            ' the ion chamber mammography profile cell for cell.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Filtration, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeAnode, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TubeFilter, Sensors.Multi, DeviceType))
        End With
        ' Sixteen items fill the 4 × 4 grid exactly, as in the other fluoroscopy and mammography
        ' variants.
        vpData.ColumnCount = 4
        vpData.RowCount = 4

        Return New ViewingProfile(vpData)
    End Function


#End Region

End Class
End Namespace
