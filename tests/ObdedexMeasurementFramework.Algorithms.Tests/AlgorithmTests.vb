Imports Obdedex.MeasurementFramework.Algorithms
Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Xunit

Public Class AlgorithmTests

    ''' <summary>
    ''' Maps the unit of an integrated wave to the unit of its integral: Gy/s becomes Gy.
    ''' </summary>
    Private Shared ReadOnly IntegralUnits As New Dictionary(Of AtomUnit, AtomUnit) From {{StandardUnits.GrayPerSecond, StandardUnits.Gray}}

    <Fact>
    Public Sub IntegralOfARectangularPulseBecomesADoseItemOfTheWavesSensor()
        ' 100 samples of 2 Gy/s at 1 ms: 0.2 Gy. The Ampere wave does not pass the unit filter.
        Dim items = {WaveItem(Samples(1000, 2.0, Function(i) i >= 200 AndAlso i < 300), 0.001),
                     Item(NewItemType(), New ValueOfWave(New WaveData({1, 1}, 0, 1), 4, StandardUnits.Ampere))}
        ' The filter passes only Gy/s waves, so of the two items only the dose rate wave becomes
        ' an input and a single Dose item results.
        Dim factory As New MeasurementItemFromAlgorithmFactory(New WaveIntegralAlgorithm(IntegralUnits), Dose,
                                                               New WaveAlgorithmInputFactory(New FilterInputIncludeUnits(StandardUnits.GrayPerSecond)))

        Dim result = factory.CreateMeasurementItems(items).Single()

        Assert.Equal(Dose, result.IdentifierTriple.ItemType)
        Assert.Equal(Sensor, result.IdentifierTriple.SensorType)
        ' 100 samples × 2 Gy/s × 0.001 s = 0.2 Gy, and the result keeps the sensor of the wave it
        ' came from.
        Assert.Equal(0.2, Number(result), 9)
        Assert.Equal(StandardUnits.Gray, DirectCast(result.Result, ValueOfDouble).Unit)
    End Sub

    <Fact>
    Public Sub FwhmOfATriangleIsHalfItsBase()
        ' Rises from 0 to 1 over the first second and falls back over the next: half height
        ' from 0.5 s to 1.5 s.
        Dim triangle = WaveItem(Enumerable.Range(0, 201).Select(Function(i) 1 - Math.Abs(i - 100) / 100.0), 0.01)
        ' The interval builds on the maximum, which is 1 at sample 100; half of it, 0.5, is
        ' reached at sample 50 (0.5 s) and at sample 150 (1.5 s).
        Dim interval As New WaveFWHMIntervalAlgorithm(New WaveMaxValueAlgorithm())
        Dim inputs = New WaveAlgorithmInputFactory(New FilterInputIncludeItemTypes(DoseRateWave)).MakeInputs({triangle}).Single()

        ' The FWHM is the length of that interval: 1.5 − 0.5 = 1.0 s.
        Dim fwhm = DirectCast(New WaveFWHMAlgorithm(interval).Calculate(inputs), ValueOfDouble)
        Dim bounds = DirectCast(interval.Calculate(inputs), ValueOfTimeInterval).Data

        Assert.Equal(1.0, fwhm.Data, 9)
        Assert.Equal(0.5, bounds.StartTime, 9)
        Assert.Equal(1.5, bounds.EndTime, 9)
    End Sub

    <Fact>
    Public Sub PulseTrainGivesCountWidthFrequencyAndDutyCycle()
        ' Five pulses of 10 ms every 50 ms (20 Hz) at 1 Gy/s, and one 1 ms spike of 0.2 Gy/s
        ' above the background threshold that only the total detection counts.
        Dim train = Samples(300, 1.0, Function(i) i Mod 50 < 10 AndAlso i < 250).ToArray()
        ' A lone 0.2 sample at index 280, above the 0.1 threshold, makes a sixth pulse.
        train(280) = 0.2
        Dim items = {WaveItem(train, 0.001),
                     Item(TriggerSensor, New ValueOfSensorType(Sensor)),
                     Item(BackgroundThreshold, New ValueOfDouble(0.1, 4, StandardUnits.GrayPerSecond))}
        ' The wave is picked by the sensor that the TriggerSensor item names, and the threshold
        ' comes from the BackgroundThreshold item.
        Dim inputs As New TriggerWaveAndDoubleAlgorithmInputFactory(New FilterInputForItemTypeAndTriggerItemType(TriggerSensor, DoseRateWave),
                                                                    New FilterInputIncludeItemTypes(BackgroundThreshold),
                                                                    New FilterInputForItemTypeAndTriggerItemType(TriggerSensor, DoseRateWave))
        Dim total As New PulseDetectionAlgorithm()
        ' The typical detection builds on the total one and leaves the spike out; width and period
        ' both build on the typical pulses.
        Dim typical As New PulseTypicalDetectionAlgorithm(total)
        Dim width As New PulseAverageWidthAlgorithm(typical)
        Dim period As New PulsePeriodDurationAlgorithm(typical)
        Dim inputSet = inputs.MakeInputs(items).Single()

        Assert.Equal(6, DirectCast(New PulseCountAlgorithm(total).Calculate(inputSet), ValueOfInteger).Data)
        Assert.Equal(5, DirectCast(New PulseCountAlgorithm(typical).Calculate(inputSet), ValueOfInteger).Data)
        ' Width is 10 samples × 1 ms = 0.01 s; a 50 ms period gives 20 Hz and a duty cycle of 0.01
        ' / 0.05 = 0.2.
        Assert.Equal(0.01, DirectCast(width.Calculate(inputSet), ValueOfDouble).Data, 9)
        Assert.Equal(20.0, DirectCast(New PulseFrequencyAlgorithm(period).Calculate(inputSet), ValueOfDouble).Data, 6)
        Assert.Equal(0.2, DirectCast(New PulseDutyCycleAlgorithm(width, period).Calculate(inputSet), ValueOfDouble).Data, 6)
    End Sub

    <Fact>
    Public Sub RatioTakesTheDenominatorInThePrefixedUnit()
        ' 2 mGy over 0.1 A·s entered as 100 mA·s: 0.02 mGy per mAs, i.e. 2E-5 Gy/mAs.
        Dim amperes = NewItemType()
        ' A·s is the unit of an integrated ampere wave, as the mapping below gives it.
        Dim ampereSecond As New Unit(StandardUnits.Ampere.ToUnitWithExponent(), StandardUnits.Second.ToUnitWithExponent())
        Dim units As New Dictionary(Of AtomUnit, AtomUnit) From {{StandardUnits.GrayPerSecond, StandardUnits.Gray}, {StandardUnits.Ampere, ampereSecond}}
        ' Each wave is one sample with a 1 s interval, so the dose integral is 0.002 Gy and the
        ' charge integral is 0.1 A·s.
        Dim items = {WaveItem({0.002}, 1.0), Item(amperes, New ValueOfWave(New WaveData({0.1F}, 0, 1), 4, StandardUnits.Ampere))}
        ' The second filter selects the ampere wave as the denominator, and the Milli prefix
        ' expresses it as 100 mA·s.
        Dim factory As New MeasurementItemFromAlgorithmFactory(New DoseRatioAlgorithm(New WaveIntegralAlgorithm(units)), Dose,
                                                               New TwoWavesAlgorithmInputFactory(New FilterInputForItemTypeAndSensorType(DoseRateWave, Sensor),
                                                                                                 New FilterInputForItemTypeAndSensorType(amperes, Sensor),
                                                                                                 New SIMetricPrefix(MetricPrefix.Milli)))

        Dim ratio = DirectCast(factory.CreateMeasurementItems(items).Single().Result, ValueOfDouble)

        ' 0.002 Gy / 100 mA·s = 0.00002 Gy per mA·s.
        Assert.Equal(0.00002, ratio.Data, 9)
        Dim milliAmpereSecond As New Unit(New SIMetricPrefix(-3), ampereSecond.ToUnitWithExponent())
        ' The expected unit is Gy times (mA·s)^−1, with the milli prefix given as exponent −3.
        Assert.Equal(New Unit(StandardUnits.Gray.ToUnitWithExponent(), milliAmpereSecond.ToUnitWithExponent(-1)), ratio.Unit)
    End Sub

End Class
