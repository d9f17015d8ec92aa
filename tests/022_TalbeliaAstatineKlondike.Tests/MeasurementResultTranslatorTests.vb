Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Astatine.Klondike
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Json
Imports Xunit

' The translators' key tables are built on first use without a lock, as on the program's one UI thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A device reply reaches the translators as the Klondike client delivers it: the protocol's
''' JsonParser reads the reply, the client hands on a KlondikeDataDictionary, and each entry becomes
''' a raw result.
''' </summary>
Public Class MeasurementResultTranslatorTests

    ''' <summary>
    ''' Builds the input the client would deliver. The JSON is parsed, converted to an
    ''' IdTupleDictionary and then to a KlondikeDataDictionary, and each pair becomes a raw result
    ''' under its key. UpdateResults takes the read-only view.
    ''' </summary>
    Private Shared Function RawResults(json As String) As ReadOnlyRawResultDictionary
        Dim data = KlondikeDataDictionary.Convert(IdTupleDictionary.Convert(New JsonParser().GetResults(json)))
        Dim results As New MeasurementRawResultCollection
        For Each entry In data
            results.Add(entry.Key, entry.Value)
        Next
        Return results.ToReadOnly()
    End Function

    ''' <summary>
    ''' Items are keyed by the full triple of item type, sensor and device, so the same item type
    ''' under another sensor is a different item.
    ''' </summary>
    Private Shared Function ResultOf(measurement As SingleMeasurement, itemType As ItemType, sensor As SensorType) As ValueBase
        Return measurement.MeasurementItemCollection(New MeasurementItemIdentifierTriple(itemType, sensor, DeviceTypes.AccuGoldUsbDevice)).Result
    End Function

    ''' <summary>
    ''' The error text is stored under the digitizer sensor as a string value.
    ''' </summary>
    Private Shared Function ErrorText(measurement As SingleMeasurement) As String
        Return DirectCast(ResultOf(measurement, ItemTypes.ErrorMessage, Sensors.Digitizer), ValueOfString).Data
    End Function

    <Fact>
    Public Sub A_device_result_becomes_measurement_items()
        Dim measurement As New SingleMeasurement()

        ' The key prefix selects the sensor (Dg the digitizer, Ms the multi sensor) and the rest
        ' selects the item type. DgUnknownThing maps to nothing.
        Call New MeasurementResultTranslator(measurement).UpdateResults(RawResults(
            "{""DgId"":7,""DgDose"":0.0012,""MsAveVoltage"":70500.5,""DgTriggerSource"":""Ms"",""Comment"":""SGk="",""DgUnknownThing"":3}"))

        Dim dose = DirectCast(ResultOf(measurement, ItemTypes.Dose, Sensors.Digitizer), ValueOfDouble)
        Assert.Equal(0.0012, dose.Data)
        ' The unit comes from the definitions table and is compared by reference.
        Assert.Same(StandardUnits.Gray, dose.Unit)
        Assert.Equal(70500.5, DirectCast(ResultOf(measurement, ItemTypes.KVAverage, Sensors.Multi), ValueOfDouble).Data)
        ' DgId becomes an integer value even though the JSON reader delivers whole numbers as
        ' Long.
        Assert.Equal(7, DirectCast(ResultOf(measurement, ItemTypes.NuggetRawId, Sensors.Digitizer), ValueOfInteger).Data)
        ' The trigger source text "Ms" is translated through the sensor keys into the multi sensor
        ' itself.
        Assert.Equal(Sensors.Multi, DirectCast(ResultOf(measurement, ItemTypes.TriggerSensor, Sensors.Digitizer), ValueOfSensorType).Data)
        Assert.Equal("Hi", DirectCast(ResultOf(measurement, ItemTypes.UserComment, Sensors.Null), ValueOfString).Data)
        ' The id item of the new measurement plus the five known keys; the unknown key is dropped.
        Assert.Equal(6, measurement.MeasurementItemCollection.Count)
        ' No error flag was present, so the health stays Ok.
        Assert.Equal(MeasurementHealth.Ok, measurement.MeasurementHealth)
    End Sub

    <Fact>
    Public Sub The_error_key_marks_the_measurement_until_an_update_comes_without_it()
        Dim measurement As New SingleMeasurement()
        Dim translator As New MeasurementResultTranslator(measurement)

        ' An error flag with no more specific flag gives the general unknown-error text and marks
        ' the measurement unreliable.
        translator.UpdateResults(RawResults("{""DgHasError"":true}"))
        Assert.Equal(MeasurementHealth.Unreliable, measurement.MeasurementHealth)
        Assert.Equal("Measurement error unknown", ErrorText(measurement))

        ' This update carries no error key. The translator removes the error item and restores Ok,
        ' so the error state lasts only until the next update without the key.
        translator.UpdateResults(RawResults("{""DgDose"":0.5}"))
        Assert.Equal(MeasurementHealth.Ok, measurement.MeasurementHealth)
        Assert.False(measurement.MeasurementItemCollection.Contains(ItemTypes.ErrorMessage))
    End Sub

    <Fact>
    Public Sub A_sensor_with_its_own_text_does_not_get_the_general_one()
        Dim measurement As New SingleMeasurement()

        ' Three out-of-range flags: two on the digitizer and one on the multi sensor.
        Call New MeasurementResultTranslator(measurement).UpdateResults(RawResults("{""MsIsOutOfRange"":true,""DgIsOutOfRange"":true,""DgIsFiltOutOfRange"":true}"))

        Assert.Equal(MeasurementHealth.Unreliable, measurement.MeasurementHealth)
        ' There is one text per flag, joined with vbNewLine. The general text appears once, from
        ' the digitizer flag; the multi sensor adds only its own text. The expected order
        ' (filtration, general, multi sensor) is not the key order of the JSON.
        Assert.Equal(String.Join(vbNewLine, "Measurement error filtration is out of range", "Measurement error out of range", "Measurement error agms out of range"),
                     ErrorText(measurement))
    End Sub

    <Fact>
    Public Sub Keys_map_to_item_and_sensor()
        ' Calls the shared key mapper directly with a placeholder raw result. It returns a pair of
        ' item definition and sensor, or Nothing when the key cannot be mapped.
        Dim map = Function(key As String) MeasurementResultTranslatorBase.GetItemTypeAndSensorType(
            New KeyValuePair(Of String, MeasurementRawResult)(key, New MeasurementRawResult(Of Integer)(key, 1)))

        ' A whole-key entry wins over splitting the key into sensor and type.
        Assert.Same(ItemTypes.DoseRatioAgmsByDD, map("MsByDdDoseRatio").Item1.ItemType)
        Assert.Equal(Sensors.Multi, map("MsByDdDoseRatio").Item2)
        Assert.Same(ItemTypes.LuminanceRate, map("LightLuminance").Item1.ItemType)
        Assert.Equal(Sensors.Light, map("LightLuminance").Item2)
        ' "Light" alone has no item part after the sensor, and "Xy" is no known sensor prefix, so
        ' both map to Nothing.
        Assert.Null(map("Light"))
        Assert.Null(map("XyDose"))
        ' "Sys" also maps to the digitizer, but the digitizer's own key stays "Dg".
        Assert.Equal("Dg", SensorDictionary.Default.GetSensorKey(Sensors.Digitizer))
    End Sub

End Class
