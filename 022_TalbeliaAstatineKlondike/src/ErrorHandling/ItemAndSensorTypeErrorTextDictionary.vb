' Maps each pair of an item type and a sensor type to a localized error text from the resource
' strings, so one item type can yield a different message per sensor. BuildDefault returns a newly
' filled dictionary on every call.
Imports System.Collections.Generic
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ErrorHandling
Friend NotInheritable Class ItemAndSensorTypeErrorTextDictionary
    Inherits Dictionary(Of (ItemType, SensorType), String)

    Public Shared Function BuildDefault() As ItemAndSensorTypeErrorTextDictionary
        ' Lookups on the tuple key match only when both the item type and the sensor are equal.
        Return New ItemAndSensorTypeErrorTextDictionary From
        {
            {(ItemTypes.DeltaSigmaSignalBad, Sensors.Multi), My.Resources.DeviceStrings.MeasurementErrorAgmsOutOfRange},
            {(ItemTypes.DeltaSigmaSignalBad, Sensors.DoseDiode), My.Resources.DeviceStrings.MeasurementErrorDoseDiodeOutOfRange},
            {(ItemTypes.DeltaSigmaSignalBad, Sensors.mA), My.Resources.DeviceStrings.MeasurementErrorMaOutOfRange}
        }
    End Function
End Class
End Namespace
