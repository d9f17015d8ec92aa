' Maps each pair of measurement item type and sensor type to the localized error text shown for
' it. The dictionary key is a tuple of both values, so a lookup matches only when both parts are
' equal. BuildDefault covers the plain item types, and the three ROI builders repeat the same
' texts for the item types suffixed Roi1, Roi2 and Roi3. Every builder returns a new instance
' filled through a collection initializer, so changes a caller makes to one result do not reach
' another.
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Astatine.Yukon.My.Resources
Namespace ErrorHandling
''' <summary>
''' Derives directly from Dictionary, so the usual Add, TryGetValue and indexer apply. A pair that
''' is not listed has no text, and reading it through the indexer throws KeyNotFoundException.
''' </summary>
Friend NotInheritable Class ItemAndSensorTypeErrorTextDictionary
  Inherits Dictionary(Of (ItemType, SensorType), String)
  ''' <summary>
  ''' Several item types share one text for the same sensor. DeltaSigmaSignalBad and IsOutOfRange on
  ''' Multi both give the Agms out-of-range text, and the three chamber sensors under IsOutOfRange
  ''' share the chamber text.
  ''' </summary>
  Public Shared Function BuildDefault() As ItemAndSensorTypeErrorTextDictionary
    ' The initializer calls Add for each entry, so listing the same pair twice throws
    ' ArgumentException when this method runs, not at compile time. The resource properties are
    ' read here, so the texts follow the resource culture in effect at the call.
    Return New ItemAndSensorTypeErrorTextDictionary From {
               {(ItemTypes.DeltaSigmaSignalBad, Sensors.Multi), DeviceStrings.MeasurementErrorAgmsOutOfRange},
               {(ItemTypes.DeltaSigmaSignalBad, Sensors.DoseDiode), DeviceStrings.MeasurementErrorDoseDiodeOutOfRange},
               {(ItemTypes.DeltaSigmaSignalBad, Sensors.mA), DeviceStrings.MeasurementErrorMaOutOfRange},
               {(ItemTypes.IsOutOfRange, Sensors.Multi), DeviceStrings.MeasurementErrorAgmsOutOfRange},
               {(ItemTypes.IsOutOfRange, Sensors.DoseDiode), DeviceStrings.MeasurementErrorDoseDiodeOutOfRange},
               {(ItemTypes.IsOutOfRange, Sensors.mA), DeviceStrings.MeasurementErrorMaOutOfRange},
               {(ItemTypes.IsOutOfRange, Sensors.IonChamber), DeviceStrings.MeasurementErrorChamberOutOfRange},
               {(ItemTypes.IsOutOfRange, Sensors.DAPChamber), DeviceStrings.MeasurementErrorChamberOutOfRange},
               {(ItemTypes.IsOutOfRange, Sensors.DLPChamber), DeviceStrings.MeasurementErrorChamberOutOfRange},
               {(ItemTypes.KVPIsTooLow, Sensors.Dynalyzer), DeviceStrings.MeasurementErrorDynalyzerKvpLow},
               {(ItemTypes.KVPPVISTooLow, Sensors.Dynalyzer), DeviceStrings.MeasurementErrorDynalyzerKvpPpvLow},
               {(ItemTypes.IsLowDoseMode, Sensors.Multi), DeviceStrings.MeasurementErrorLowDoseMode},
               {(ItemTypes.KVPPVISTooLow, Sensors.Multi), DeviceStrings.MeasurementErrorAgmsKvpPpvLow},
               {(ItemTypes.FiltrationIsTooHigh, Sensors.Multi), DeviceStrings.MeasurementErrorFiltrationHigh},
               {(ItemTypes.FiltrationIsTooLow, Sensors.Multi), DeviceStrings.MeasurementErrorFiltrationLow},
               {(ItemTypes.KVIsTooHigh, Sensors.Multi), DeviceStrings.MeasurementErrorAgmsKvHigh},
               {(ItemTypes.KVIsTooLow, Sensors.Multi), DeviceStrings.MeasurementErrorAgmsKvLow}
           }
  End Function

  ''' <summary>
  ''' Holds only the ROI-suffixed forms of the last eight default entries. The out-of-range and
  ''' delta-sigma pairs have no ROI form here.
  ''' </summary>
  Public Shared Function BuildDefaultRoi1() As ItemAndSensorTypeErrorTextDictionary
    Return New ItemAndSensorTypeErrorTextDictionary From {
               {(ItemTypes.KVPIsTooLowRoi1, Sensors.Dynalyzer), DeviceStrings.MeasurementErrorDynalyzerKvpLow},
               {(ItemTypes.KVPPVISTooLowRoi1, Sensors.Dynalyzer), DeviceStrings.MeasurementErrorDynalyzerKvpPpvLow},
               {(ItemTypes.IsLowDoseModeRoi1, Sensors.Multi), DeviceStrings.MeasurementErrorLowDoseMode},
               {(ItemTypes.KVPPVISTooLowRoi1, Sensors.Multi), DeviceStrings.MeasurementErrorAgmsKvpPpvLow},
               {(ItemTypes.FiltrationIsTooHighRoi1, Sensors.Multi), DeviceStrings.MeasurementErrorFiltrationHigh},
               {(ItemTypes.FiltrationIsTooLowRoi1, Sensors.Multi), DeviceStrings.MeasurementErrorFiltrationLow},
               {(ItemTypes.KVIsTooHighRoi1, Sensors.Multi), DeviceStrings.MeasurementErrorAgmsKvHigh},
               {(ItemTypes.KVIsTooLowRoi1, Sensors.Multi), DeviceStrings.MeasurementErrorAgmsKvLow}
           }
  End Function

  ''' <summary>
  ''' Same eight entries as BuildDefaultRoi1, keyed by Roi2 item types. The texts are identical, so
  ''' only the item key tells the regions apart.
  ''' </summary>
  Public Shared Function BuildDefaultRoi2() As ItemAndSensorTypeErrorTextDictionary
    Return New ItemAndSensorTypeErrorTextDictionary From {
               {(ItemTypes.KVPIsTooLowRoi2, Sensors.Dynalyzer), DeviceStrings.MeasurementErrorDynalyzerKvpLow},
               {(ItemTypes.KVPPVISTooLowRoi2, Sensors.Dynalyzer), DeviceStrings.MeasurementErrorDynalyzerKvpPpvLow},
               {(ItemTypes.IsLowDoseModeRoi2, Sensors.Multi), DeviceStrings.MeasurementErrorLowDoseMode},
               {(ItemTypes.KVPPVISTooLowRoi2, Sensors.Multi), DeviceStrings.MeasurementErrorAgmsKvpPpvLow},
               {(ItemTypes.FiltrationIsTooHighRoi2, Sensors.Multi), DeviceStrings.MeasurementErrorFiltrationHigh},
               {(ItemTypes.FiltrationIsTooLowRoi2, Sensors.Multi), DeviceStrings.MeasurementErrorFiltrationLow},
               {(ItemTypes.KVIsTooHighRoi2, Sensors.Multi), DeviceStrings.MeasurementErrorAgmsKvHigh},
               {(ItemTypes.KVIsTooLowRoi2, Sensors.Multi), DeviceStrings.MeasurementErrorAgmsKvLow}
           }
  End Function

  ''' <summary>
  ''' Roi3 counterpart of the two builders above. Each builder lists its pairs separately, so a pair
  ''' added to one does not appear in the others.
  ''' </summary>
  Public Shared Function BuildDefaultRoi3() As ItemAndSensorTypeErrorTextDictionary
    Return New ItemAndSensorTypeErrorTextDictionary From {
               {(ItemTypes.KVPIsTooLowRoi3, Sensors.Dynalyzer), DeviceStrings.MeasurementErrorDynalyzerKvpLow},
               {(ItemTypes.KVPPVISTooLowRoi3, Sensors.Dynalyzer), DeviceStrings.MeasurementErrorDynalyzerKvpPpvLow},
               {(ItemTypes.IsLowDoseModeRoi3, Sensors.Multi), DeviceStrings.MeasurementErrorLowDoseMode},
               {(ItemTypes.KVPPVISTooLowRoi3, Sensors.Multi), DeviceStrings.MeasurementErrorAgmsKvpPpvLow},
               {(ItemTypes.FiltrationIsTooHighRoi3, Sensors.Multi), DeviceStrings.MeasurementErrorFiltrationHigh},
               {(ItemTypes.FiltrationIsTooLowRoi3, Sensors.Multi), DeviceStrings.MeasurementErrorFiltrationLow},
               {(ItemTypes.KVIsTooHighRoi3, Sensors.Multi), DeviceStrings.MeasurementErrorAgmsKvHigh},
               {(ItemTypes.KVIsTooLowRoi3, Sensors.Multi), DeviceStrings.MeasurementErrorAgmsKvLow}
           }
  End Function
End Class
End Namespace
