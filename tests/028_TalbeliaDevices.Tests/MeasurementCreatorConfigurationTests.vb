Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.Devices.CommonTypes

Public Class MeasurementCreatorConfigurationTests

    Private Shared Function Item(itemType As ItemType, sensor As SensorType, value As ValueBase) As MeasurementItem
        Return New MeasurementItem(value, New MeasurementItemIdentifierTriple(itemType, sensor, DeviceTypes.AccuGoldUsbDevice))
    End Function

    ''' <summary>
    ''' Five pulses of 20 ms every 100 ms at 1 Gy/s, sampled every ms: the pulse average duration is
    ''' the pulses' width, and the pulse repetition period their period.
    ''' </summary>
    <Fact>
    Public Sub PulseAverageDurationIsTheWidthAndPulseRepetitionPeriodThePeriod()
        Dim samples = Enumerable.Range(0, 500).Select(Function(i) If(i Mod 100 < 20, 1.0F, 0.0F)).ToArray()
        Dim items = {Item(ItemTypes.DoseRateWave, Sensors.IonChamber, New ValueOfWave(New WaveData(samples, 0.0, 0.001), 4, StandardUnits.GrayPerSecond)),
                     Item(ItemTypes.TriggerSensor, Sensors.Digitizer, New ValueOfSensorType(Sensors.IonChamber)),
                     Item(ItemTypes.BackgroundThreshold, Sensors.IonChamber, New ValueOfDouble(0.1, 4, StandardUnits.GrayPerSecond))}

        Dim results = MeasurementItemFromAlgorithmFactory.CreateMeasurementItems(New MeasurementCreatorConfiguration().ParametrizedAlgorithms, items)

        Dim duration = results.Single(Function(i) i.IdentifierTriple.ItemType.Equals(ItemTypes.PulseAverageDuration))
        Assert.Equal(0.02, CDbl(duration.Result.Data), 6)
        Dim period = results.Single(Function(i) i.IdentifierTriple.ItemType.Equals(ItemTypes.PulseRepetitionPeriod))
        Assert.Equal(0.1, CDbl(period.Result.Data), 6)
    End Sub

    ''' <summary>
    ''' A DLP chamber's rate wave of 2 Gy*m/s for half a second integrates to a dose-length
    ''' product of 1 Gy*m.
    ''' </summary>
    <Fact>
    Public Sub ADlpRateWaveIntegratesToTheDoseLengthProduct()
        Dim samples = Enumerable.Repeat(2.0F, 500).ToArray()
        Dim items = {Item(ItemTypes.DoseLengthProductRateWave, Sensors.DLPChamber, New ValueOfWave(New WaveData(samples, 0.0, 0.001), 4, UnitDefinitions.GrayMeterPerSecond))}

        Dim results = MeasurementItemFromAlgorithmFactory.CreateMeasurementItems(New MeasurementCreatorConfiguration().ParametrizedAlgorithms, items)

        Dim dlp = results.Single(Function(i) i.IdentifierTriple.ItemType.Equals(ItemTypes.DoseLengthProduct))
        Assert.Equal(1.0, CDbl(dlp.Result.Data), 6)
    End Sub

End Class
