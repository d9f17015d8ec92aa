' Builds, for each sensor kind, the ordered menu of result entries offered for result selection.
' Every override follows the same pattern. It gets one sensor value from Sensors and adds entries
' to a local list in display order, using the inherited BuildResultSelectionItem and
' GetDurationResultItem helpers. It then returns the list wrapped in a ReadOnlyCollection. Most
' entries pair a headline item type with an array holding the overall value and its Roi1 to Roi3
' variants. The multi-sensor menu also nests entries under group headers built directly from
' identifier triples.
Option Strict On
Imports System.Collections.ObjectModel
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Common

Namespace ViewModels.Session

    ''' <summary>
    ''' Supplies concrete contents for the menu builders declared in ResultSelectionMenuViewModel.
    ''' It holds no fields of its own, so each result depends only on Sensors, ItemTypes and the
    ''' base helpers it calls.
    ''' </summary>
    Public Class ListResultSelectionMenuViewModel
        Inherits ResultSelectionMenuViewModel

        ''' <summary>
        ''' Digitizer menu with thirteen entries. It is the only builder here that ends with
        ''' SensorID instead of Serial, and the only one that mixes three sensor values: the
        ''' digitizer, the framework's empty sensor and Sensors.Null.
        ''' </summary>
        Public Overrides Function BuildDigitizerSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
            ' Captured once so every digitizer entry below is tagged with the same sensor value;
            ' replacing it changes which sensor each entry refers to.
            Dim sensor = Sensors.Digitizer()
            Dim items = New List(Of ResultSelectionMenuItem)
            ' The hierarchical index entry comes first and uses the three-argument overload. It
            ' takes the framework's standard empty sensor and empty device type, so it is not tied
            ' to the digitizer.
            items.Add(BuildResultSelectionItem(StandardSensorTypes.EmptySensor, StandardItemTypes.MeasurementHierarchicalIndex, StandardDeviceTypes.Empty))
            ' The headline type is StartTime, and the array repeats it first, followed by its
            ' three Roi variants, giving four types under one entry. Every Roi-aware entry below
            ' uses this same headline-plus-array shape.
            items.Add(
                BuildResultSelectionItem(sensor, ItemTypes.StartTime,
                                         New ItemType() {ItemTypes.StartTime, ItemTypes.StartTimeRoi1, ItemTypes.StartTimeRoi2, ItemTypes.StartTimeRoi3}))
            ' Duration comes from the inherited helper with no sensor argument, so its sensor is
            ' whatever the base class supplies. Every builder in this class adds it exactly once.
            items.Add(GetDurationResultItem())
            ' Entries built without an array pass only a sensor and an item type, so no Roi
            ' variants are listed for them here.
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.FullWidthHalfMax))
            items.Add(
                BuildResultSelectionItem(sensor, ItemTypes.TotalPulseCount,
                                         New ItemType() {
                                             ItemTypes.TotalPulseCount, ItemTypes.TotalPulseCountRoi1, ItemTypes.TotalPulseCountRoi2, ItemTypes.TotalPulseCountRoi3}))
            items.Add(
                BuildResultSelectionItem(sensor, ItemTypes.PulseRate,
                                         New ItemType() {ItemTypes.PulseRate, ItemTypes.PulseRateRoi1, ItemTypes.PulseRateRoi2, ItemTypes.PulseRateRoi3}))
            items.Add(
                BuildResultSelectionItem(sensor, ItemTypes.PulseAverageDuration,
                                         New ItemType() {
                                             ItemTypes.PulseAverageDuration, ItemTypes.PulseAverageDurationRoi1, ItemTypes.PulseAverageDurationRoi2, ItemTypes.PulseAverageDurationRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.AirPressure))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.TriggerSensor))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.TriggerLevel))
            ' The user comment is keyed to Sensors.Null rather than the digitizer, so it is not
            ' associated with this sensor's results.
            items.Add(BuildResultSelectionItem(Sensors.Null, ItemTypes.UserComment))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.ErrorMessage))

            ' Sensor ID closes the digitizer menu; it takes the place of the Serial entry that
            ' ends every other builder.
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.SensorID))

            ' ReadOnlyCollection wraps the local list rather than copying it. Because no other
            ' reference to the list leaves this method, callers cannot add or remove entries, and
            ' the order built above is the order returned.
            Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
        End Function

        ''' <summary>
        ''' Multi-sensor menu. Unlike the others, it starts with two group entries, kilovolt and
        ''' dose, each holding child entries. These are followed by flat entries for HVL,
        ''' filtration, calibration, duration and serial, seven top-level entries in all.
        ''' </summary>
        Public Overrides Function BuildMultiSensorSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
            Dim sensor = Sensors.Multi()
            Dim items = New List(Of ResultSelectionMenuItem)
            ' The four kilovolt children are built here but never added to items directly; they
            ' reach the menu only through the group header created below.
            Dim kvAverageResultItem As ResultSelectionMenuItem = BuildResultSelectionItem(sensor, ItemTypes.KVAverage,
                                         New ItemType() {
                                         ItemTypes.KVAverage, ItemTypes.KVAverageRoi1, ItemTypes.KVAverageRoi2, ItemTypes.KVAverageRoi3})
            Dim kvPpvResultItem As ResultSelectionMenuItem = BuildResultSelectionItem(sensor, ItemTypes.KVPPV,
                                         New ItemType() {
                                         ItemTypes.KVPPV, ItemTypes.KVPPVRoi1, ItemTypes.KVPPVRoi2, ItemTypes.KVPPVRoi3})
            Dim kvFftAverageResultItem As ResultSelectionMenuItem = BuildResultSelectionItem(sensor, ItemTypes.KVFftAveragekV,
                                        New ItemType() {
                                        ItemTypes.KVFftAveragekV, ItemTypes.KVFftAveragekVRoi1, ItemTypes.KVFftAveragekVRoi2, ItemTypes.KVFftAveragekVRoi3})
            Dim kVpResultItem As ResultSelectionMenuItem = BuildResultSelectionItem(sensor, ItemTypes.KiloVoltPeak,
                                         New ItemType() {
                                         ItemTypes.KiloVoltPeak, ItemTypes.KiloVoltPeakRoi1, ItemTypes.KiloVoltPeakRoi2, ItemTypes.KiloVoltPeakRoi3})
            ' The group header's identity is a label item type combined with the multi sensor and
            ' the USB device type constant. The order of the child array that follows is the
            ' display order: average, PPV, FFT average, then peak.
            Dim kvTripleIdentifier As MeasurementItemIdentifierTriple = New MeasurementItemIdentifierTriple(ItemTypes.ResultSelectionLabelKiloVolt, sensor, DeviceTypes.AccuGoldUsbDevice)
            ' The header is built with the ResultSelectionMenuItem constructor and a read-only
            ' collection of child items instead of an item-type array; this is how a nested
            ' submenu is expressed in this class.
            items.Add(New ResultSelectionMenuItem(kvTripleIdentifier, New ReadOnlyCollection(Of ResultSelectionMenuItem)(New ResultSelectionMenuItem() {kvAverageResultItem, kvPpvResultItem, kvFftAverageResultItem, kVpResultItem})))

            ' Dose children follow the same two-step pattern as the kilovolt group: each is built
            ' first and attached only through the dose header below.
            Dim doseResultItem As ResultSelectionMenuItem = BuildResultSelectionItem(sensor, ItemTypes.Dose,
                                         New ItemType() {
                                         ItemTypes.Dose, ItemTypes.DoseRoi1, ItemTypes.DoseRoi2, ItemTypes.DoseRoi3})
            ' Dose rate carries five types: the overall value, its three Roi variants and
            ' OverallDoseRate. That gives it one more choice than the four-element entries around
            ' it.
            Dim doseRateResultItem As ResultSelectionMenuItem = BuildResultSelectionItem(sensor, ItemTypes.DoseRate,
                                         New ItemType() {
                                         ItemTypes.DoseRate, ItemTypes.DoseRateRoi1, ItemTypes.DoseRateRoi2, ItemTypes.DoseRateRoi3, ItemTypes.OverallDoseRate})
            Dim peakAverageRateResultItem As ResultSelectionMenuItem = BuildResultSelectionItem(sensor, ItemTypes.PeakAverageRate,
                                         New ItemType() {
                                         ItemTypes.PeakAverageRate, ItemTypes.PeakAverageRateRoi1, ItemTypes.PeakAverageRateRoi2, ItemTypes.PeakAverageRateRoi3})
            Dim dosePerPulseResultItem As ResultSelectionMenuItem = BuildResultSelectionItem(sensor, ItemTypes.DosePerPulse,
                                         New ItemType() {
                                         ItemTypes.DosePerPulse, ItemTypes.DosePerPulseRoi1, ItemTypes.DosePerPulseRoi2, ItemTypes.DosePerPulseRoi3})
            Dim dosePermAsResultItem As ResultSelectionMenuItem = BuildResultSelectionItem(sensor, ItemTypes.DosePermAs,
                                         New ItemType() {
                                         ItemTypes.DosePermAs, ItemTypes.DosePermAsRoi1, ItemTypes.DosePermAsRoi2, ItemTypes.DosePermAsRoi3})

            ' The dose header reuses ItemTypes.Dose rather than a dedicated label type, so the
            ' header and its first child share the same item type and sensor. Code that looks up
            ' entries by those two values alone should expect both to match.
            Dim dmaqResultID As MeasurementItemIdentifierTriple = New MeasurementItemIdentifierTriple(ItemTypes.Dose, sensor, DeviceTypes.AccuGoldUsbDevice)
            items.Add(New ResultSelectionMenuItem(dmaqResultID, New ReadOnlyCollection(Of ResultSelectionMenuItem)(New ResultSelectionMenuItem() {doseResultItem, doseRateResultItem, peakAverageRateResultItem, dosePerPulseResultItem, dosePermAsResultItem})))
            ' HVL and filtration are added flat after the two groups, each with the usual
            ' four-element Roi array.
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.HVL,
                                         New ItemType() {ItemTypes.HVL, ItemTypes.HVLRoi1, ItemTypes.HVLRoi2, ItemTypes.HVLRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Filtration,
                                         New ItemType() {ItemTypes.Filtration, ItemTypes.FiltrationRoi1, ItemTypes.FiltrationRoi2, ItemTypes.FiltrationRoi3}))
            ' The calibration entry breaks the pattern. Its headline is a label type that does not
            ' appear in its own array, and the array holds the tube anode, tube filter and
            ' calibration title types instead of Roi variants.
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.ResultSelectionLabelCalibration,
                                         New ItemType() {ItemTypes.TubeAnode, ItemTypes.TubeFilter, ItemTypes.CalibrationTitle}))
            ' As in every builder except the digitizer one, duration sits directly before the
            ' closing Serial entry.
            items.Add(GetDurationResultItem())
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Serial))

            Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
        End Function

        ''' <summary>
        ''' Ion chamber menu. It uses the same four- and five-element array pattern as the multi
        ''' sensor's dose children, but keeps every entry flat with no group headers.
        ''' </summary>
        Public Overrides Function BuildIcSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
            Dim sensor = Sensors.IonChamber()
            Dim items = New List(Of ResultSelectionMenuItem)
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Dose,
                                         New ItemType() {ItemTypes.Dose, ItemTypes.DoseRoi1, ItemTypes.DoseRoi2, ItemTypes.DoseRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseRate,
                                         New ItemType() {ItemTypes.DoseRate, ItemTypes.DoseRateRoi1, ItemTypes.DoseRateRoi2, ItemTypes.DoseRateRoi3, ItemTypes.OverallDoseRate}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DosePerPulse,
                                         New ItemType() {ItemTypes.DosePerPulse, ItemTypes.DosePerPulseRoi1, ItemTypes.DosePerPulseRoi2, ItemTypes.DosePerPulseRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DosePermAs,
                                         New ItemType() {ItemTypes.DosePermAs, ItemTypes.DosePermAsRoi1, ItemTypes.DosePermAsRoi2, ItemTypes.DosePermAsRoi3}))
            ' The IC-by-AGMS dose ratio is offered only in this menu and keeps the standard
            ' overall-plus-three-Roi layout.
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseRatioICByAgms,
                                         New ItemType() {ItemTypes.DoseRatioICByAgms, ItemTypes.DoseRatioICByAgmsRoi1, ItemTypes.DoseRatioICByAgmsRoi2, ItemTypes.DoseRatioICByAgmsRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.PeakAverageRate,
                                         New ItemType() {ItemTypes.PeakAverageRate, ItemTypes.PeakAverageRateRoi1, ItemTypes.PeakAverageRateRoi2, ItemTypes.PeakAverageRateRoi3}))
            ' Temperature has no Roi array and is keyed to the ion chamber itself.
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Temperature))
            ' Air pressure is taken from the digitizer sensor, not the ion chamber, so this entry
            ' refers to the digitizer's value. The DAP, DLP and DAP check menus do the same.
            items.Add(BuildResultSelectionItem(Sensors.Digitizer, ItemTypes.AirPressure))
            items.Add(GetDurationResultItem())
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Serial))

            Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
        End Function
        ''' <summary>
        ''' Dose diode menu. It mirrors the ion chamber menu's dose entries but has two ratio
        ''' entries, diode by AGMS and diode by IC, and no temperature or air pressure entries.
        ''' </summary>
        Public Overrides Function BuildDdSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
            Dim sensor = Sensors.DoseDiode()
            Dim items = New List(Of ResultSelectionMenuItem)
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Dose,
                                         New ItemType() {ItemTypes.Dose, ItemTypes.DoseRoi1, ItemTypes.DoseRoi2, ItemTypes.DoseRoi3}))
            ' As in the other dose-rate entries, OverallDoseRate is appended as a fifth type after
            ' the three Roi variants.
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseRate,
                                         New ItemType() {ItemTypes.DoseRate, ItemTypes.DoseRateRoi1, ItemTypes.DoseRateRoi2, ItemTypes.DoseRateRoi3, ItemTypes.OverallDoseRate}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DosePerPulse,
                                         New ItemType() {ItemTypes.DosePerPulse, ItemTypes.DosePerPulseRoi1, ItemTypes.DosePerPulseRoi2, ItemTypes.DosePerPulseRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DosePermAs,
                                         New ItemType() {ItemTypes.DosePermAs, ItemTypes.DosePermAsRoi1, ItemTypes.DosePermAsRoi2, ItemTypes.DosePermAsRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseRatioDDByAgms,
                                         New ItemType() {ItemTypes.DoseRatioDDByAgms, ItemTypes.DoseRatioDDByAgmsRoi1, ItemTypes.DoseRatioDDByAgmsRoi2, ItemTypes.DoseRatioDDByAgmsRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseRatioDDByIC,
                                         New ItemType() {ItemTypes.DoseRatioDDByIC, ItemTypes.DoseRatioDDByICRoi1, ItemTypes.DoseRatioDDByICRoi2, ItemTypes.DoseRatioDDByICRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.PeakAverageRate,
                                         New ItemType() {ItemTypes.PeakAverageRate, ItemTypes.PeakAverageRateRoi1, ItemTypes.PeakAverageRateRoi2, ItemTypes.PeakAverageRateRoi3}))
            items.Add(GetDurationResultItem())
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Serial))

            Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
        End Function

        ''' <summary>
        ''' Dose area product menu. Each product entry keeps the headline-plus-Roi shape, and the
        ''' rate entry adds OverallDoseAreaProductRate as a fifth type.
        ''' </summary>
        Public Overrides Function BuildDapSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
            Dim sensor = Sensors.DAPChamber()
            Dim items = New List(Of ResultSelectionMenuItem)
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseAreaProduct,
                                         New ItemType() {ItemTypes.DoseAreaProduct, ItemTypes.DoseAreaProductRoi1, ItemTypes.DoseAreaProductRoi2, ItemTypes.DoseAreaProductRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseAreaProductRate,
                                         New ItemType() {ItemTypes.DoseAreaProductRate, ItemTypes.DoseAreaProductRateRoi1, ItemTypes.DoseAreaProductRateRoi2, ItemTypes.DoseAreaProductRateRoi3, ItemTypes.OverallDoseAreaProductRate}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseAreaProductPerPulse,
                                         New ItemType() {ItemTypes.DoseAreaProductPerPulse, ItemTypes.DoseAreaProductPerPulseRoi1, ItemTypes.DoseAreaProductPerPulseRoi2, ItemTypes.DoseAreaProductPerPulseRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseAreaProductPermAs,
                                         New ItemType() {ItemTypes.DoseAreaProductPermAs, ItemTypes.DoseAreaProductPermAsRoi1, ItemTypes.DoseAreaProductPermAsRoi2, ItemTypes.DoseAreaProductPermAsRoi3}))
            ' Temperature and the digitizer's air pressure follow the product entries, the same
            ' tail used by the ion chamber menu.
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Temperature))
            items.Add(BuildResultSelectionItem(Sensors.Digitizer, ItemTypes.AirPressure))
            items.Add(GetDurationResultItem())
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Serial))

            Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
        End Function

        ''' <summary>
        ''' Dose length product menu. It has the same structure as the DAP menu, with each dose area
        ''' product type replaced by its dose length product counterpart, including the overall rate
        ''' in the fifth array slot.
        ''' </summary>
        Public Overrides Function BuildDlpSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
            Dim sensor = Sensors.DLPChamber()
            Dim items = New List(Of ResultSelectionMenuItem)
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseLengthProduct,
                                         New ItemType() {ItemTypes.DoseLengthProduct, ItemTypes.DoseLengthProductRoi1, ItemTypes.DoseLengthProductRoi2, ItemTypes.DoseLengthProductRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseLengthProductRate,
                                         New ItemType() {ItemTypes.DoseLengthProductRate, ItemTypes.DoseLengthProductRateRoi1, ItemTypes.DoseLengthProductRateRoi2, ItemTypes.DoseLengthProductRateRoi3, ItemTypes.OverallDoseLengthProductRate}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseLengthProductPerPulse,
                                         New ItemType() {ItemTypes.DoseLengthProductPerPulse, ItemTypes.DoseLengthProductPerPulseRoi1, ItemTypes.DoseLengthProductPerPulseRoi2, ItemTypes.DoseLengthProductPerPulseRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseLengthProductPermAs,
                                         New ItemType() {ItemTypes.DoseLengthProductPermAs, ItemTypes.DoseLengthProductPermAsRoi1, ItemTypes.DoseLengthProductPermAsRoi2, ItemTypes.DoseLengthProductPermAsRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Temperature))
            items.Add(BuildResultSelectionItem(Sensors.Digitizer, ItemTypes.AirPressure))
            items.Add(GetDurationResultItem())
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Serial))

            Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
        End Function

        ''' <summary>
        ''' Light sensor menu, the shortest here, with four flat entries. Illuminance and luminance
        ''' are offered only as single types, with no Roi arrays.
        ''' </summary>
        Public Overrides Function BuildAglsSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
            Dim sensor = Sensors.Light()
            Dim items = New List(Of ResultSelectionMenuItem)
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.IlluminanceRate))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.LuminanceRate))
            items.Add(GetDurationResultItem())
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Serial))

            Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
        End Function

        ''' <summary>
        ''' Same layout as the DAP menu minus the per-mAs entry. Its entries are keyed to the
        ''' DAPCheckPlus sensor, so they stay distinct from the DAP chamber's entries even where the
        ''' item types match.
        ''' </summary>
        Public Overrides Function BuildDapChkSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
            Dim sensor = Sensors.DAPCheckPlus()
            Dim items = New List(Of ResultSelectionMenuItem)
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseAreaProduct,
                                         New ItemType() {ItemTypes.DoseAreaProduct, ItemTypes.DoseAreaProductRoi1, ItemTypes.DoseAreaProductRoi2, ItemTypes.DoseAreaProductRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseAreaProductRate,
                                         New ItemType() {ItemTypes.DoseAreaProductRate, ItemTypes.DoseAreaProductRateRoi1, ItemTypes.DoseAreaProductRateRoi2, ItemTypes.DoseAreaProductRateRoi3, ItemTypes.OverallDoseAreaProductRate}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseAreaProductPerPulse,
                                         New ItemType() {ItemTypes.DoseAreaProductPerPulse, ItemTypes.DoseAreaProductPerPulseRoi1, ItemTypes.DoseAreaProductPerPulseRoi2, ItemTypes.DoseAreaProductPerPulseRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Temperature))
            ' Air pressure again comes from the digitizer rather than from this menu's own sensor.
            items.Add(BuildResultSelectionItem(Sensors.Digitizer, ItemTypes.AirPressure))
            items.Add(GetDurationResultItem())
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Serial))

            Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
        End Function

        ''' <summary>
        ''' Dynalyzer menu. It offers the kilovolt entries flat rather than under a group header,
        ''' and leaves out the FFT average that the multi sensor's kilovolt group includes.
        ''' </summary>
        Public Overrides Function BuildDynalyzerSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
            Dim sensor = Sensors.Dynalyzer()
            Dim items = New List(Of ResultSelectionMenuItem)
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.KVAverage,
                             New ItemType() {
                             ItemTypes.KVAverage, ItemTypes.KVAverageRoi1, ItemTypes.KVAverageRoi2, ItemTypes.KVAverageRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.KVPPV,
                             New ItemType() {
                             ItemTypes.KVPPV, ItemTypes.KVPPVRoi1, ItemTypes.KVPPVRoi2, ItemTypes.KVPPVRoi3}))
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.KiloVoltPeak,
                                         New ItemType() {
                                         ItemTypes.KiloVoltPeak, ItemTypes.KiloVoltPeakRoi1, ItemTypes.KiloVoltPeakRoi2, ItemTypes.KiloVoltPeakRoi3}))
            items.Add(GetDurationResultItem())
            ' Serial closes the menu, matching every builder here except the digitizer one.
            items.Add(BuildResultSelectionItem(sensor, ItemTypes.Serial))

            Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
        End Function


    End Class
End Namespace
