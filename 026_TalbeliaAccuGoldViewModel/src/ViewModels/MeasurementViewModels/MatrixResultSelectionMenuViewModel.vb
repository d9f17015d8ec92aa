' Builds the result selection menus for a matrix layout, one overriding method per sensor kind,
' each returning a read-only list of menu entries in insertion order. Entries come mostly from the
' inherited BuildResultSelectionItem, which receives a sensor, a leading item type and sometimes
' further item types such as the Roi1 to Roi3 variants. The inherited GetDurationResultItem adds a
' duration entry, with no sensor argument, to each of the nine menus. Only the multi-sensor menu
' nests entries, grouping the kV and dose results under header entries built from
' MeasurementItemIdentifierTriple. The methods share no fields and need no call order, because
' each call fills a new local list.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Common
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions
Imports ItemTypes = Talbelia.Devices.AccuGold.Definitions.ItemTypes

Namespace ViewModels.MeasurementViewModels
''' <summary>
''' Supplies every submenu the base class lets it override. The differences between menus are only
''' which item types are listed, under which sensor, and in what order.
''' </summary>
Public Class MatrixResultSelectionMenuViewModel
    Inherits ResultSelectionMenuViewModel

    ''' <summary>
    ''' Returns 8 flat entries: duration, FullWidthHalfMax, TotalDuration, pulse count, pulse rate,
    ''' AirPressure, TriggerSensor and TriggerLevel.
    ''' </summary>
    Public Overrides Function BuildDigitizerSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        ' Every entry here is tagged with the digitizer sensor. The other menus also use this
        ' sensor for their AirPressure entries.
        Dim sensor As SensorType = Sensors.Digitizer
        Dim items As New List(Of ResultSelectionMenuItem)()

        ' In this menu the duration entry comes first. Every other submenu adds it last, so moving
        ' it here changes only this menu's order.
        items.Add(GetDurationResultItem())
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.FullWidthHalfMax))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.TotalDuration))

        ' The leading item type is repeated as the first extra argument, followed by Roi1 to Roi3.
        ' The entry therefore carries the whole result plus its three Roi variants, four item
        ' types in all.
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.TotalPulseCount,
                                           ItemTypes.TotalPulseCount,
                                           ItemTypes.TotalPulseCountRoi1,
                                           ItemTypes.TotalPulseCountRoi2,
                                           ItemTypes.TotalPulseCountRoi3))
        ' Built on the same four-type pattern as the pulse count entry above.
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.PulseRate,
                                           ItemTypes.PulseRate,
                                           ItemTypes.PulseRateRoi1,
                                           ItemTypes.PulseRateRoi2,
                                           ItemTypes.PulseRateRoi3))
        ' These last three entries pass only the leading item type, so they carry no Roi variants.
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.AirPressure))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.TriggerSensor))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.TriggerLevel))

        ' ReadOnlyCollection wraps the local list without copying it. Since the list never leaves
        ' this method, callers cannot add, remove or reorder the entries.
        Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
    End Function

    ''' <summary>
    ''' Returns 6 top-level entries: a kV group with 4 children, a dose group with 5 children, HVL,
    ''' Filtration, a calibration entry and duration. It is the only submenu whose result has a
    ''' second level.
    ''' </summary>
    Public Overrides Function BuildMultiSensorSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        Dim sensor As SensorType = Sensors.Multi
        Dim items As New List(Of ResultSelectionMenuItem)()

        ' The four kV results are built into locals, not added to items directly, because they
        ' become children of the kV header below rather than top-level entries.
        Dim kVAverage = BuildResultSelectionItem(sensor, ItemTypes.KVAverage,
                                                 ItemTypes.KVAverage,
                                                 ItemTypes.KVAverageRoi1,
                                                 ItemTypes.KVAverageRoi2,
                                                 ItemTypes.KVAverageRoi3)
        Dim kVPPV = BuildResultSelectionItem(sensor, ItemTypes.KVPPV,
                                             ItemTypes.KVPPV,
                                             ItemTypes.KVPPVRoi1,
                                             ItemTypes.KVPPVRoi2,
                                             ItemTypes.KVPPVRoi3)
        ' Only this menu lists the FFT average kV result. The Dynalyzer menu offers the other
        ' three kV results but not this one.
        Dim kVFftAverage = BuildResultSelectionItem(sensor, ItemTypes.KVFftAveragekV,
                                                    ItemTypes.KVFftAveragekV,
                                                    ItemTypes.KVFftAveragekVRoi1,
                                                    ItemTypes.KVFftAveragekVRoi2,
                                                    ItemTypes.KVFftAveragekVRoi3)
        Dim kVPeak = BuildResultSelectionItem(sensor, ItemTypes.KiloVoltPeak,
                                              ItemTypes.KiloVoltPeak,
                                              ItemTypes.KiloVoltPeakRoi1,
                                              ItemTypes.KiloVoltPeakRoi2,
                                              ItemTypes.KiloVoltPeakRoi3)

        ' The header identifier pairs a label item type with the multi sensor and the AccuGold USB
        ' device type. The label is a separate item type, not one of the four kV results.
        Dim kVMetricTitleItem = New MeasurementItemIdentifierTriple(ItemTypes.ResultSelectionLabelKiloVolt, sensor, DeviceTypes.AccuGoldUsbDevice)
        ' The header entry takes its children as a read-only collection built from the array, so
        ' the array order sets the order of the children: average, PPV, FFT average, peak.
        items.Add(New ResultSelectionMenuItem(kVMetricTitleItem, New ReadOnlyCollection(Of ResultSelectionMenuItem)(
            New ResultSelectionMenuItem() {kVAverage, kVPPV, kVFftAverage, kVPeak})))

        ' Built the same way as the kV children, to be grouped under the dose header further down.
        Dim dose = BuildResultSelectionItem(sensor, ItemTypes.Dose,
                                               ItemTypes.Dose,
                                               ItemTypes.DoseRoi1,
                                               ItemTypes.DoseRoi2,
                                               ItemTypes.DoseRoi3)
        ' Rate entries take a fifth item type, OverallDoseRate, after Roi3. So doseRate carries
        ' five item types where its sibling entries carry four.
        Dim doseRate = BuildResultSelectionItem(sensor, ItemTypes.DoseRate,
                                                ItemTypes.DoseRate,
                                                ItemTypes.DoseRateRoi1,
                                                ItemTypes.DoseRateRoi2,
                                                ItemTypes.DoseRateRoi3,
                                                ItemTypes.OverallDoseRate)
        Dim peakAverageRate = BuildResultSelectionItem(sensor, ItemTypes.PeakAverageRate,
                                                       ItemTypes.PeakAverageRate,
                                                       ItemTypes.PeakAverageRateRoi1,
                                                       ItemTypes.PeakAverageRateRoi2,
                                                       ItemTypes.PeakAverageRateRoi3)
        Dim dosePerPulse = BuildResultSelectionItem(sensor, ItemTypes.DosePerPulse,
                                                    ItemTypes.DosePerPulse,
                                                    ItemTypes.DosePerPulseRoi1,
                                                    ItemTypes.DosePerPulseRoi2,
                                                    ItemTypes.DosePerPulseRoi3)

        Dim dosePermAs = BuildResultSelectionItem(sensor, ItemTypes.DosePermAs,
                                                  ItemTypes.DosePermAs,
                                                  ItemTypes.DosePermAsRoi1,
                                                  ItemTypes.DosePermAsRoi2,
                                                  ItemTypes.DosePermAsRoi3)

        ' The dose header's identifier uses ItemTypes.Dose, the same item type that leads its
        ' first child. The two differ in that the header is built with children and the child is
        ' built through BuildResultSelectionItem.
        Dim doseMetricTitleItem = New MeasurementItemIdentifierTriple(ItemTypes.Dose, sensor, DeviceTypes.AccuGoldUsbDevice)
        ' Five children in array order: dose, dose rate, peak average rate, dose per pulse, dose
        ' per mAs. Adding a dose result to this menu means adding it to both the locals above and
        ' this array.
        items.Add(New ResultSelectionMenuItem(doseMetricTitleItem, New ReadOnlyCollection(Of ResultSelectionMenuItem)(
            New ResultSelectionMenuItem() {dose, doseRate, peakAverageRate, dosePerPulse, dosePermAs})))

        ' HVL and Filtration stay top-level entries with the usual four item types, after both
        ' groups.
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.HVL,
                                           ItemTypes.HVL,
                                           ItemTypes.HVLRoi1,
                                           ItemTypes.HVLRoi2,
                                           ItemTypes.HVLRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.Filtration,
                                           ItemTypes.Filtration,
                                           ItemTypes.FiltrationRoi1,
                                           ItemTypes.FiltrationRoi2,
                                           ItemTypes.FiltrationRoi3))

        ' Unlike the other multi-type entries, the leading label item type is not repeated in the
        ' list that follows. The entry carries TubeAnode, TubeFilter and CalibrationTitle, three
        ' item types, under the calibration label.
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.ResultSelectionLabelCalibration,
                                           ItemTypes.TubeAnode,
                                           ItemTypes.TubeFilter,
                                           ItemTypes.CalibrationTitle))

        ' Added last here, after the calibration entry, unlike the digitizer menu where it comes
        ' first.
        items.Add(GetDurationResultItem())

        ' Wraps the six top-level entries. The nested collections were already made read-only when
        ' the headers were built.
        Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
    End Function

    ''' <summary>
    ''' Returns 9 flat entries for the ion chamber: six dose-related results, Temperature,
    ''' AirPressure and duration.
    ''' </summary>
    Public Overrides Function BuildIcSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        Dim sensor As SensorType = Sensors.IonChamber
        Dim items As New List(Of ResultSelectionMenuItem)()

        items.Add(BuildResultSelectionItem(sensor, ItemTypes.Dose,
                                               ItemTypes.Dose,
                                               ItemTypes.DoseRoi1,
                                               ItemTypes.DoseRoi2,
                                               ItemTypes.DoseRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseRate,
                                           ItemTypes.DoseRate,
                                           ItemTypes.DoseRateRoi1,
                                           ItemTypes.DoseRateRoi2,
                                           ItemTypes.DoseRateRoi3,
                                           ItemTypes.OverallDoseRate))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DosePerPulse,
                                           ItemTypes.DosePerPulse,
                                           ItemTypes.DosePerPulseRoi1,
                                           ItemTypes.DosePerPulseRoi2,
                                           ItemTypes.DosePerPulseRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DosePermAs,
                                           ItemTypes.DosePermAs,
                                           ItemTypes.DosePermAsRoi1,
                                           ItemTypes.DosePermAsRoi2,
                                           ItemTypes.DosePermAsRoi3))
        ' Compares this sensor's dose against another measurement. The dose diode menu has the
        ' matching ratio plus a second ratio against the ion chamber.
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseRatioICByAgms,
                                           ItemTypes.DoseRatioICByAgms,
                                           ItemTypes.DoseRatioICByAgmsRoi1,
                                           ItemTypes.DoseRatioICByAgmsRoi2,
                                           ItemTypes.DoseRatioICByAgmsRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.PeakAverageRate,
                                           ItemTypes.PeakAverageRate,
                                           ItemTypes.PeakAverageRateRoi1,
                                           ItemTypes.PeakAverageRateRoi2,
                                           ItemTypes.PeakAverageRateRoi3))
        ' Temperature is tagged with the ion chamber sensor itself, and has no Roi variants.
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.Temperature))
        ' AirPressure is tagged with the digitizer sensor rather than the local sensor variable.
        ' So this entry identifies the same sensor and item type as the AirPressure entry in the
        ' digitizer menu.
        items.Add(BuildResultSelectionItem(Sensors.Digitizer, ItemTypes.AirPressure))
        items.Add(GetDurationResultItem())

        Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
    End Function


    ''' <summary>
    ''' Returns 8 flat entries for the dose diode. Unlike the ion chamber menu, it has neither a
    ''' Temperature nor an AirPressure entry.
    ''' </summary>
    Public Overrides Function BuildDdSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        Dim sensor As SensorType = Sensors.DoseDiode
        Dim items As New List(Of ResultSelectionMenuItem)()

        items.Add(BuildResultSelectionItem(sensor, ItemTypes.Dose,
                                               ItemTypes.Dose,
                                               ItemTypes.DoseRoi1,
                                               ItemTypes.DoseRoi2,
                                               ItemTypes.DoseRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseRate,
                                               ItemTypes.DoseRate,
                                               ItemTypes.DoseRateRoi1,
                                               ItemTypes.DoseRateRoi2,
                                               ItemTypes.DoseRateRoi3,
                                               ItemTypes.OverallDoseRate))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DosePerPulse,
                                               ItemTypes.DosePerPulse,
                                               ItemTypes.DosePerPulseRoi1,
                                               ItemTypes.DosePerPulseRoi2,
                                               ItemTypes.DosePerPulseRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DosePermAs,
                                                ItemTypes.DosePermAs,
                                                ItemTypes.DosePermAsRoi1,
                                                ItemTypes.DosePermAsRoi2,
                                                ItemTypes.DosePermAsRoi3))
        ' First of two ratio entries. Each follows the four-type pattern of the result followed by
        ' its Roi1 to Roi3 variants.
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseRatioDDByAgms,
                                               ItemTypes.DoseRatioDDByAgms,
                                               ItemTypes.DoseRatioDDByAgmsRoi1,
                                               ItemTypes.DoseRatioDDByAgmsRoi2,
                                               ItemTypes.DoseRatioDDByAgmsRoi3))
        ' The ratio of this sensor against the ion chamber, offered only in this menu.
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseRatioDDByIC,
                                               ItemTypes.DoseRatioDDByIC,
                                               ItemTypes.DoseRatioDDByICRoi1,
                                               ItemTypes.DoseRatioDDByICRoi2,
                                               ItemTypes.DoseRatioDDByICRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.PeakAverageRate,
                                           ItemTypes.PeakAverageRate,
                                           ItemTypes.PeakAverageRateRoi1,
                                           ItemTypes.PeakAverageRateRoi2,
                                           ItemTypes.PeakAverageRateRoi3))
        items.Add(GetDurationResultItem())

        Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
    End Function

    ''' <summary>
    ''' Returns 7 flat entries: four dose area product results, Temperature, AirPressure and
    ''' duration.
    ''' </summary>
    Public Overrides Function BuildDapSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        Dim sensor As SensorType = Sensors.DAPChamber
        Dim items As New List(Of ResultSelectionMenuItem)()

        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseAreaProduct,
                                           ItemTypes.DoseAreaProduct,
                                           ItemTypes.DoseAreaProductRoi1,
                                           ItemTypes.DoseAreaProductRoi2,
                                           ItemTypes.DoseAreaProductRoi3))
        ' Like the dose rate entries, this rate carries an Overall variant as a fifth item type,
        ' after Roi3.
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseAreaProductRate,
                                           ItemTypes.DoseAreaProductRate,
                                           ItemTypes.DoseAreaProductRateRoi1,
                                           ItemTypes.DoseAreaProductRateRoi2,
                                           ItemTypes.DoseAreaProductRateRoi3,
                                           ItemTypes.OverallDoseAreaProductRate))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseAreaProductPerPulse,
                                           ItemTypes.DoseAreaProductPerPulse,
                                           ItemTypes.DoseAreaProductPerPulseRoi1,
                                           ItemTypes.DoseAreaProductPerPulseRoi2,
                                           ItemTypes.DoseAreaProductPerPulseRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseAreaProductPermAs,
                                           ItemTypes.DoseAreaProductPermAs,
                                           ItemTypes.DoseAreaProductPermAsRoi1,
                                           ItemTypes.DoseAreaProductPermAsRoi2,
                                           ItemTypes.DoseAreaProductPermAsRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.Temperature))
        ' Uses the digitizer sensor for AirPressure, as the ion chamber, DLP and DAP check menus
        ' also do.
        items.Add(BuildResultSelectionItem(Sensors.Digitizer, ItemTypes.AirPressure))
        items.Add(GetDurationResultItem())
        Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
    End Function

    ''' <summary>
    ''' Builds the same shape as the DAP menu, dose length product results in place of dose area
    ''' product, for 7 flat entries in all.
    ''' </summary>
    Public Overrides Function BuildDlpSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)

        Dim sensor As SensorType = Sensors.DLPChamber
        Dim items As New List(Of ResultSelectionMenuItem)()

        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseLengthProduct,
                                           ItemTypes.DoseLengthProduct,
                                           ItemTypes.DoseLengthProductRoi1,
                                           ItemTypes.DoseLengthProductRoi2,
                                           ItemTypes.DoseLengthProductRoi3))
        ' The rate again carries its Overall variant as a fifth item type after Roi3.
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseLengthProductRate,
                                           ItemTypes.DoseLengthProductRate,
                                           ItemTypes.DoseLengthProductRateRoi1,
                                           ItemTypes.DoseLengthProductRateRoi2,
                                           ItemTypes.DoseLengthProductRateRoi3,
                                           ItemTypes.OverallDoseLengthProductRate))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseLengthProductPerPulse,
                                           ItemTypes.DoseLengthProductPerPulse,
                                           ItemTypes.DoseLengthProductPerPulseRoi1,
                                           ItemTypes.DoseLengthProductPerPulseRoi2,
                                           ItemTypes.DoseLengthProductPerPulseRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseLengthProductPermAs,
                                           ItemTypes.DoseLengthProductPermAs,
                                           ItemTypes.DoseLengthProductPermAsRoi1,
                                           ItemTypes.DoseLengthProductPermAsRoi2,
                                           ItemTypes.DoseLengthProductPermAsRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.Temperature))
        ' AirPressure is tagged with the digitizer sensor, not the DLP chamber.
        items.Add(BuildResultSelectionItem(Sensors.Digitizer, ItemTypes.AirPressure))
        items.Add(GetDurationResultItem())
        Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
    End Function

    ''' <summary>
    ''' The shortest menu: two light results and duration, 3 entries.
    ''' </summary>
    Public Overrides Function BuildAglsSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)

        Dim sensor As SensorType = Sensors.Light
        Dim items As New List(Of ResultSelectionMenuItem)()

        ' Both light results pass only their leading item type, so neither carries Roi variants.
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.IlluminanceRate))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.LuminanceRate))
        items.Add(GetDurationResultItem())

        Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
    End Function

    ''' <summary>
    ''' Returns 6 flat entries. It mirrors the DAP chamber menu under its own sensor but leaves out
    ''' the per-mAs result.
    ''' </summary>
    Public Overrides Function BuildDapChkSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        Dim sensor As SensorType = Sensors.DAPCheckPlus
        Dim items As New List(Of ResultSelectionMenuItem)()

        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseAreaProduct,
                                           ItemTypes.DoseAreaProduct,
                                           ItemTypes.DoseAreaProductRoi1,
                                           ItemTypes.DoseAreaProductRoi2,
                                           ItemTypes.DoseAreaProductRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseAreaProductRate,
                                           ItemTypes.DoseAreaProductRate,
                                           ItemTypes.DoseAreaProductRateRoi1,
                                           ItemTypes.DoseAreaProductRateRoi2,
                                           ItemTypes.DoseAreaProductRateRoi3,
                                           ItemTypes.OverallDoseAreaProductRate))
        ' Per-pulse is the last dose area product result here. No DoseAreaProductPermAs entry
        ' follows it, as one does in the DAP menu.
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.DoseAreaProductPerPulse,
                                           ItemTypes.DoseAreaProductPerPulse,
                                           ItemTypes.DoseAreaProductPerPulseRoi1,
                                           ItemTypes.DoseAreaProductPerPulseRoi2,
                                           ItemTypes.DoseAreaProductPerPulseRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.Temperature))
        items.Add(BuildResultSelectionItem(Sensors.Digitizer, ItemTypes.AirPressure))
        items.Add(GetDurationResultItem())
        Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
    End Function

    ''' <summary>
    ''' Returns 4 flat entries: three kV results and duration. The same kV results appear in the
    ''' multi-sensor menu, but there they are nested under a header.
    ''' </summary>
    Public Overrides Function BuildDynalyzerSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        Dim sensor As SensorType = Sensors.Dynalyzer
        Dim items As New List(Of ResultSelectionMenuItem)()
        ' Here the kV entries are added straight to the top level, each with its Roi1 to Roi3
        ' variants, and no header identifier is built.
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.KVAverage,
                                               ItemTypes.KVAverage,
                                               ItemTypes.KVAverageRoi1,
                                               ItemTypes.KVAverageRoi2,
                                               ItemTypes.KVAverageRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.KVPPV,
                                               ItemTypes.KVPPV,
                                               ItemTypes.KVPPVRoi1,
                                               ItemTypes.KVPPVRoi2,
                                               ItemTypes.KVPPVRoi3))
        items.Add(BuildResultSelectionItem(sensor, ItemTypes.KiloVoltPeak,
                                               ItemTypes.KiloVoltPeak,
                                               ItemTypes.KiloVoltPeakRoi1,
                                               ItemTypes.KiloVoltPeakRoi2,
                                               ItemTypes.KiloVoltPeakRoi3))
        ' Adds duration last, keeping the position it has in every menu except the digitizer one.
        items.Add(GetDurationResultItem())
        Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(items)
    End Function


End Class
End Namespace
