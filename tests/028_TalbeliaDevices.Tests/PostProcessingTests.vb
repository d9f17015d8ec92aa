Imports Talbelia.Devices.Digitizer
Imports Talbelia.Devices.Digitizer.PostProcessing

Public Class PostProcessingTests

    ''' <summary>
    ''' The second index of the wave buffer, that is, the column of samples that belongs to the
    ''' chamber input.
    ''' </summary>
    Private Const ChamberPage As Integer = DigitizerInput.Chamber

    ''' <summary>
    ''' Standard thresholds, one chamber average in the peak, and an ion chamber with the given Id.
    ''' An empty Id is what the legacy-chamber test passes.
    ''' </summary>
    Private Shared Function Configuration(chamberId As String) As DigitizerRawConfiguration
        Return New DigitizerRawConfiguration() With {
            .Thresholds = ThresholdsAndScaleFactorsFactory.CreateStandard(),
            .DigitizerSettings = New DigitizerSettings() With {.MeasChamberAveragesInPeak = 1, .PostDisplayStart = 100},
            .SensorIdentification = New SensorIdentification() With {.IonChamber = New ExtendedNativeSensor() With {.Id = chamberId, .Serial = "1234567"}}}
    End Function

    ''' <summary>
    ''' A result of ten buffer samples with 2.5 mGy total chamber dose, as the driver leaves it.
    ''' </summary>
    Private Shared Function IonChamberProcessor(wrapper As MeasurementWrapper, chamberId As String) As IonChamberPostProcessor
        Dim buffer(9, 10) As Single
        For sample = 0 To 9
            buffer(sample, ChamberPage) = 3000
        Next
        ' Fifteen realtime values, and only index 5 is non-zero; its 2.5 is expected back as a
        ' Dose of 0.0025 Gy.
        Dim realtime(14) As Double
        realtime(5) = 2.5
        Return New IonChamberPostProcessor() With {
            .MeasurementWrapper = wrapper,
            .RawConfiguration = Configuration(chamberId),
            .RealtimeOutputs = realtime,
            .TriggerSettings = New TriggerSettings() With {.TriggerChannel = DigitizerInput.Chamber},
            .MainPulseDurationSeconds = 2,
            .IsWaveModeEnabled = True,
            .WaveRenderer = New DoseSensorWaveRenderer() With {.Buffer = buffer, .WaveStartIndex = 0, .WaveStopIndex = 9, .WaveLength = 10}}
    End Function

    Private Shared Function Value(measurement As SingleMeasurement, itemType As ItemType, sensor As SensorType) As Object
        Return measurement.MeasurementItemCollection.Items(itemType, sensor).Single().Result.Data
    End Function

    <Fact>
    Public Sub IonChamberResultGivesDoseRateAndWave()
        Dim measurement As New SingleMeasurement()
        Dim processor = IonChamberProcessor(New MeasurementWrapper(measurement), "IC-STD")

        ' The raw values 5000, 4000 and 2000 are expected back as DoseRate 5, DoseRateEnd 4 and
        ' DosePerPulse 2, each divided by 1000.
        processor.AddIonChamberResult(New SensorIntegrationResults(0, 5000), New SensorIntegrationResults(0, 4000), New PulseResults(1, 1, 0, 2000, 0))

        Assert.Equal(0.0025, CDbl(Value(measurement, ItemTypes.Dose, Sensors.IonChamber)), 9)
        Assert.Equal(5.0, CDbl(Value(measurement, ItemTypes.DoseRate, Sensors.IonChamber)), 9)
        Assert.Equal(4.0, CDbl(Value(measurement, ItemTypes.DoseRateEnd, Sensors.IonChamber)), 9)
        Assert.Equal(2.0, CDbl(Value(measurement, ItemTypes.DosePerPulse, Sensors.IonChamber)), 9)
        Dim wave = DirectCast(measurement.MeasurementItemCollection.Items(ItemTypes.DoseRateWave, Sensors.IonChamber).Single().Result, ValueOfWave)
        Assert.Equal(10, wave.Data.Wave.Length)
        Assert.Equal(3.0F, wave.Data.Wave(0))
    End Sub

    <Fact>
    Public Sub LegacyChamberGivesDoseButNoWave()
        Dim measurement As New SingleMeasurement()
        ' An empty chamber Id still yields a dose, but the test expects no DoseRateWave item and a
        ' SuppressWave item set to true instead.
        Dim processor = IonChamberProcessor(New MeasurementWrapper(measurement), "")

        processor.AddIonChamberResult(New SensorIntegrationResults(0, 5000), New SensorIntegrationResults(0, 4000), New PulseResults(1, 1, 0, 2000, 0))

        Assert.Equal(0.0025, CDbl(Value(measurement, ItemTypes.Dose, Sensors.IonChamber)), 9)
        Assert.False(measurement.MeasurementItemCollection.Items(ItemTypes.DoseRateWave, Sensors.IonChamber).Any())
        Assert.True(CBool(Value(measurement, ItemTypes.SuppressWave, Sensors.IonChamber)))
    End Sub

    <Fact>
    Public Sub OutOfRangeChamberGivesAFaultAndNoDose()
        Dim measurement As New SingleMeasurement()
        Dim processor = IonChamberProcessor(New MeasurementWrapper(measurement), "IC-STD")
        ' A range of 1 counts as out of range here: no Dose item is added, and DeltaSigmaSignalBad
        ' is set instead.
        processor.SensorStates.IonChamberRange = 1

        processor.AddIonChamberResult(New SensorIntegrationResults(0, 5000), New SensorIntegrationResults(0, 4000), New PulseResults(1, 1, 0, 2000, 0))

        Assert.False(measurement.MeasurementItemCollection.Items(ItemTypes.Dose, Sensors.IonChamber).Any())
        Assert.True(CBool(Value(measurement, ItemTypes.DeltaSigmaSignalBad, Sensors.IonChamber)))
    End Sub

    ''' <summary>
    ''' A multi-sensor result out of range is flagged as a sensor fault before any kV evaluation,
    ''' which would need the native driver.
    ''' </summary>
    <Fact>
    Public Sub OutOfRangeMultiSensorResultGivesAFault()
        Dim measurement As New SingleMeasurement()
        ' No kV calibration is set. The range of 1 must make AddResults report the fault before
        ' reaching anything that needs one.
        Dim processor As New AgmsPostProcessor() With {
            .MeasurementWrapper = New MeasurementWrapper(measurement),
            .RawConfiguration = Configuration("IC-STD"),
            .SensorStates = New DigitizerSensorStates() With {.AgmsRange = 1}}

        processor.AddResults()

        Assert.True(CBool(Value(measurement, ItemTypes.DeltaSigmaSignalBad, Sensors.Multi)))
        ' The ErrorMessage item may belong to any sensor; it only has to have non-empty text.
        Assert.Contains(measurement.MeasurementItemCollection.Items(ItemTypes.ErrorMessage), Function(i) CStr(i.Result.Data).Length > 0)
    End Sub

    ''' <summary>
    ''' The digitizer's realtime converter sets the multi sensor's kV items; once that sensor is no
    ''' longer relevant, either realtime converter drops them all.
    ''' </summary>
    <Fact>
    Public Sub RealtimeConversionDropsTheKvItemsOfAMultiSensorNoLongerRelevant()
        Dim config = Configuration("IC-STD")
        ' The standard kV calibration is what lets the digitizer converter produce multi-sensor kV
        ' items from the realtime values.
        config.kVCalibration = Digitizer.MultiSensorCalibration.KVStackCalibrationFactory.CreateStandard()
        Dim realtime(14) As Double
        ' Index 9 is the only non-zero realtime value; on its own it yields KVPPV items for the
        ' multi sensor.
        realtime(9) = 80
        Dim digitizerConverter As New RealtimeValuesToMeasurementConverter(config)
        Dim loopConverter As New RealtimeMeasurementConverter(config, New Obdedex.MeasurementFramework.Device.EmptyMeasurementDevice())
        Dim measurements = {New SingleMeasurement(), New SingleMeasurement()}
        ' Both measurements first receive kV items, so the later drop is tested on a filled
        ' measurement for each converter.
        For Each measurement In measurements
            digitizerConverter.Convert(RealtimeValuesRaw.CopyFromArray(realtime), 0, 0, New AglsReadingsCache(), measurement)
        Next
        Assert.NotEmpty(measurements(1).MeasurementItemCollection.Items(ItemTypes.KVPPV, Sensors.Multi))

        ' Zeroes the multi sensor's relative stop threshold in the configuration both converters
        ' were built with; their next conversions must treat the sensor as no longer relevant.
        config.Thresholds.RelativeStopThreshold(DigitizerInput.MultiSensor) = 0
        digitizerConverter.Convert(RealtimeValuesRaw.CopyFromArray(realtime), 0, 0, New AglsReadingsCache(), measurements(0))
        ' The loop converter handles measurements(1), and WaitOnConversion is called so that its
        ' conversion has finished before the assertions read the items.
        loopConverter.Convert(realtime, 0, measurements(1))
        loopConverter.WaitOnConversion()

        ' Each of the three kV item types must be absent from both measurements.
        For Each kvItem In {ItemTypes.KVPPV, ItemTypes.KiloVoltPeak, ItemTypes.KVFftAveragekV}
            Assert.All(measurements, Sub(m) Assert.Empty(m.MeasurementItemCollection.Items(kvItem, Sensors.Multi)))
        Next
    End Sub

End Class
