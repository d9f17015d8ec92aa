Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Astatine.Klondike
Imports Talbelia.Devices.AccuGold.Definitions
Imports Xunit

''' <summary>
''' Waves and their metadata, through the translator the wave factory builds.
''' </summary>
Public Class WaveResultTranslatorTests

    ''' <summary>
    ''' Arguments come in key, value pairs; the loop steps by two, taking each key as a string.
    ''' </summary>
    Private Shared Function Raw(ParamArray entries As Object()) As ReadOnlyRawResultDictionary
        Dim results As New MeasurementRawResultCollection
        For index = 0 To entries.Length - 1 Step 2
            results.Add(CStr(entries(index)), entries(index + 1))
        Next
        Return results.ToReadOnly()
    End Function

    Private Shared Function ResultOf(measurement As SingleMeasurement, itemType As ItemType, sensor As SensorType) As ValueBase
        Return measurement.MeasurementItemCollection(New MeasurementItemIdentifierTriple(itemType, sensor, DeviceTypes.AccuGoldUsbDevice)).Result
    End Function

    <Fact>
    Public Sub A_wave_is_placed_on_the_trigger_time_scale()
        Dim measurement As New SingleMeasurement()
        ' The factory's type argument picks the translator. The preview translator attaches a
        ' NuggetPreviewWave as the altered wave.
        Dim translator = New MeasurementWaveResultTranslatorFactory(Of MeasurementPreviewWaveResultTranslator)().Create(measurement)

        ' Numbers arrive as the JSON reader gives them (whole numbers as Long).
        translator.UpdateWaveResults(Raw("DgSamplesPerSecond", 1000L, "DgTriggerStartIndex", 200L, "DgTriggerStopIndex", 700L),
                                     Raw("MsVoltageWave", New Single() {0.25F, 0.5F}))

        ' The wave is stored under the multi sensor because of the Ms prefix of MsVoltageWave.
        Dim wave = DirectCast(ResultOf(measurement, ItemTypes.KVWave, Sensors.Multi), ValueOfWave)
        ' kV samples are shown in volts.
        Assert.Equal(New Single() {250.0F, 500.0F}, wave.Data.Wave)
        ' The start time is −200 / 1000 = −0.2 s, so time zero falls on the trigger start index.
        ' The sample interval is 1 / 1000 = 0.001 s.
        Assert.Equal(-0.2, wave.Data.StartTime, 9)
        Assert.Equal(0.001, wave.Data.SampleInterval, 9)
        Assert.IsType(Of NuggetPreviewWave)(wave.AlteredWave)
        ' The interval starts at the stop index, measured from the trigger start: (700 − 200) /
        ' 1000 = 0.5 s.
        Assert.Equal(0.5, DirectCast(ResultOf(measurement, ItemTypes.PostMainSignalInterval, Sensors.Digitizer), ValueOfTimeInterval).Data.StartTime, 9)
    End Sub

    <Fact>
    Public Sub Waves_without_usable_metadata_give_no_wave()
        Dim measurement As New SingleMeasurement()
        ' With empty metadata the health becomes Error and no wave item is added at all.
        Call New MeasurementWaveResultTranslatorFactory(Of MeasurementFullWaveResultTranslator)().Create(measurement).
            UpdateWaveResults(Raw(), Raw("MsVoltageWave", New Single() {1.0F}))
        Assert.Equal(MeasurementHealth.Error, measurement.MeasurementHealth)
        Assert.False(measurement.MeasurementItemCollection.Contains(ItemTypes.KVWave))

        measurement = New SingleMeasurement()
        ' This translator is built directly instead of through the factory. The metadata is
        ' present but the sample rate is zero.
        Call New MeasurementFullWaveResultTranslator(measurement).
            UpdateWaveResults(Raw("DgSamplesPerSecond", 0L, "DgTriggerStartIndex", 0L, "DgTriggerStopIndex", 5L), Raw("MsVoltageWave", New Single() {1.0F}))
        ' A zero rate still yields a wave item, holding ValueEmpty, but adds no post-signal
        ' interval item.
        Assert.IsType(Of ValueEmpty)(ResultOf(measurement, ItemTypes.KVWave, Sensors.Multi))
        Assert.False(measurement.MeasurementItemCollection.Contains(ItemTypes.PostMainSignalInterval))
    End Sub

End Class
