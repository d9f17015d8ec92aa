' Builds, once at construction, the list of bindings a virtual measurement uses to derive new
' items from recorded waves. Each binding pairs an algorithm, the item type it produces, and an
' input factory whose filters pick the measured items that feed it. The constructor runs
' SetupAlgorithms, which creates base algorithm instances (wave integral, kV average, pulse
' detection) and passes each into the algorithms built on it, so many bindings share one instance.
' Bindings are split into three private collections: general, average-peak and pulse. Each is
' exposed as a read-only view, and ParametrizedAlgorithms joins all three in a set order.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Algorithms
Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Public Class MeasurementCreatorConfiguration
    Implements IParametrizeAVirtualMeasurement

#Region "private members"

    ''' <summary>
    ''' General bindings: integrals, rates, dose per total dose, kV average, kV peak, extrema and
    ''' dose ratios. They are added in the order SetupAlgorithms calls its helpers.
    ''' </summary>
    Private ReadOnly _algorithms As New Collection(Of MeasurementItemFromAlgorithmFactory)

    ''' <summary>
    ''' Pulse bindings, filled only through AddPulseAlgorithm from the AddPulseResults chain.
    ''' </summary>
    Private ReadOnly _pulseAlgorithms As New Collection(Of MeasurementItemFromAlgorithmFactory)

    ''' <summary>
    ''' Holds only the dose peak-average binding from AddAveragePeak; the kV peak binding made
    ''' alongside it goes into _algorithms instead.
    ''' </summary>
    Private ReadOnly _averagePeakAlgorithms As New Collection(Of MeasurementItemFromAlgorithmFactory)
#End Region

#Region "IParametrizeAVirtualMeasurement"

    Public ReadOnly Property ItemTypesToCopy As ReadOnlyCollection(Of ItemType) _
        Implements IParametrizeAVirtualMeasurement.ItemTypesToCopy
        Get
            Return ItemTypes.VirtualMeasurementCopyItemTypes
        End Get
    End Property

    Public ReadOnly Property DurationItemType As ItemType Implements IParametrizeAVirtualMeasurement.DurationItemType
        Get
            Return ItemTypes.Duration
        End Get
    End Property

    ''' <summary>
    ''' Builds a new list on each call in this order: general, average-peak, pulse. Callers get a
    ''' snapshot and cannot change the private collections through it.
    ''' </summary>
    Public Overridable ReadOnly Property ParametrizedAlgorithms As ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory) _
        Implements IParametrizeAVirtualMeasurement.ParametrizedAlgorithms
        Get
            Dim list As New List(Of MeasurementItemFromAlgorithmFactory)
            list.AddRange(_algorithms)
            list.AddRange(_averagePeakAlgorithms)
            list.AddRange(_pulseAlgorithms)
            Return New ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)(list)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Wraps the private collection instead of copying it, so the view shows the collection's
    ''' current contents.
    ''' </summary>
    Public ReadOnly Property PulseAlgorithms As ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)
        Get
            Return New ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)(_pulseAlgorithms)
        End Get
    End Property

    ''' <summary>
    ''' Returns only _algorithms, so it leaves out the average-peak binding as well as the pulse
    ''' bindings.
    ''' </summary>
    Public ReadOnly Property AlgorithmsWithoutPulseAlgorithms As ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)
        Get
            Return New ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)(_algorithms)
        End Get
    End Property

    Public ReadOnly Property AveragePeakAlgorithms As ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)
        Get
            Return New ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)(_averagePeakAlgorithms)
        End Get
    End Property

    ''' <summary>
    ''' All bindings are set up here; nothing else adds to the collections.
    ''' </summary>
    Public Sub New()
        SetupAlgorithms()
    End Sub

    ''' <summary>
    ''' Input factory for most pulse bindings. The same trigger-sensor/dose-rate-wave filter is
    ''' passed as the first and third argument, with background threshold as the middle input and
    ''' Sensors.Digitizer last. Each call builds a new factory, so no two bindings share one.
    ''' </summary>
    Private Shared Function GetInputFactoryForTriggerWave() As TriggerWaveAndDoubleAlgorithmInputFactory
        Return New TriggerWaveAndDoubleAlgorithmInputFactory(New FilterInputForItemTypeAndTriggerItemType _
                                                                 (ItemTypes.TriggerSensor, ItemTypes.DoseRateWave),
                     New FilterInputIncludeItemTypes(ItemTypes.BackgroundThreshold),
                     New FilterInputForItemTypeAndTriggerItemType _
                         (ItemTypes.TriggerSensor, ItemTypes.DoseRateWave), Sensors.Digitizer)
    End Function

    ''' <summary>
    ''' Like GetInputFactoryForTriggerWave, but the first input matches DoseRateWave by item type
    ''' alone and no sensor argument is passed. It serves dose per pulse and average maximum per
    ''' pulse.
    ''' </summary>
    Private Shared Function GetInputFactoryForTriggerWaveWithoutOutputSensor() _
        As TriggerWaveAndDoubleAlgorithmInputFactory
        Return New TriggerWaveAndDoubleAlgorithmInputFactory(New FilterInputIncludeItemTypes(ItemTypes.DoseRateWave),
                                                                   New FilterInputIncludeItemTypes _
                                                                       (ItemTypes.BackgroundThreshold),
                                                                   New FilterInputForItemTypeAndTriggerItemType _
                                                                       (ItemTypes.TriggerSensor,
                                                                        ItemTypes.DoseRateWave))
    End Function

    ''' <summary>
    ''' Pairs the DoseRateWave and TotalDose items of the same sensor type, so each sensor's wave is
    ''' matched to its own total.
    ''' </summary>
    Private Shared Function _
        GetInputFactoryForWaveAndDouble(ByVal sensorType As SensorType) As WaveAndDoubleAlgorithmInputFactory
        Return New WaveAndDoubleAlgorithmInputFactory(New FilterInputForItemTypeAndSensorType _
                                                          (ItemTypes.DoseRateWave, sensorType),
                                                      New FilterInputForItemTypeAndSensorType _
                                                          (ItemTypes.TotalDose, sensorType))
    End Function

    Private Sub AddAlgorithm(ByVal algorithm As IAlgorithmBase, ByVal resultItemType As ItemType,
                             ByVal inputFactory As IMakeInputs)
        _algorithms.Add(New MeasurementItemFromAlgorithmFactory(algorithm, resultItemType, inputFactory))
    End Sub

    Private Sub AddPulseAlgorithm(ByVal algorithm As IAlgorithmBase, ByVal resultItemType As ItemType,
                                  ByVal inputFactory As IMakeInputs)
        _pulseAlgorithms.Add(New MeasurementItemFromAlgorithmFactory(algorithm, resultItemType, inputFactory))
    End Sub

    ''' <summary>
    ''' The order matters because later helpers build on earlier results. The integral is created
    ''' first because total dose per dose, rates and dose ratios all wrap it. The kV average must
    ''' exist before AddAveragePeak. The call order also sets the order within _algorithms, so dose
    ''' ratios end up last there.
    ''' </summary>
    Private Sub SetupAlgorithms()
        Dim integral As WaveIntegralAlgorithm = AddIntegrals()
        AddTotalDosePerDose(integral)
        AddRates(integral)

        Dim kvAverage As WaveAverageWithoutZeroAlgorithm = AddKvAverage()
        AddAveragePeak(kvAverage)
        AddExtrema()
        AddPulseResults()
        AddDoseRatios(integral)
    End Sub

    ''' <summary>
    ''' One DoseRatioAlgorithm, wrapping the shared integral, serves all nine bindings. There are
    ''' six ordered pairs of Multi, DoseDiode and IonChamber dose-rate waves. There are also three
    ''' DosePermAs bindings, each dividing one sensor's dose-rate wave by the mA current wave.
    ''' </summary>
    Private Sub AddDoseRatios(ByVal waveIntegralAlgorithm As WaveIntegralAlgorithm)
        Dim doseRatioAlgorithm As New DoseRatioAlgorithm(waveIntegralAlgorithm)
        AddAlgorithm(doseRatioAlgorithm, ItemTypes.DoseRatioAgmsByDD,
                     GetInputFactoryForTwoWaves(Sensors.Multi, Sensors.DoseDiode))

        AddAlgorithm(doseRatioAlgorithm, ItemTypes.DoseRatioAgmsByIC,
                     GetInputFactoryForTwoWaves(Sensors.Multi, Sensors.IonChamber))

        AddAlgorithm(doseRatioAlgorithm, ItemTypes.DoseRatioDDByAgms,
                     GetInputFactoryForTwoWaves(Sensors.DoseDiode, Sensors.Multi))

        AddAlgorithm(doseRatioAlgorithm, ItemTypes.DoseRatioDDByIC,
                     GetInputFactoryForTwoWaves(Sensors.DoseDiode, Sensors.IonChamber))

        AddAlgorithm(doseRatioAlgorithm, ItemTypes.DoseRatioICByAgms,
                     GetInputFactoryForTwoWaves(Sensors.IonChamber, Sensors.Multi))

        AddAlgorithm(doseRatioAlgorithm, ItemTypes.DoseRatioICByDD,
                     GetInputFactoryForTwoWaves(Sensors.IonChamber, Sensors.DoseDiode))

        ' The three DosePermAs bindings share one result item type; they differ only in the
        ' numerator sensor.
        AddAlgorithm(doseRatioAlgorithm, ItemTypes.DosePermAs,
                     GetInputFactoryForTwoWaves(ItemTypes.DoseRateWave, Sensors.Multi, ItemTypes.CurrentWave,
                                                Sensors.mA, New SIMetricPrefix(MetricPrefix.Milli)))

        AddAlgorithm(doseRatioAlgorithm, ItemTypes.DosePermAs,
                     GetInputFactoryForTwoWaves(ItemTypes.DoseRateWave, Sensors.IonChamber, ItemTypes.CurrentWave,
                                                Sensors.mA, New SIMetricPrefix(MetricPrefix.Milli)))

        AddAlgorithm(doseRatioAlgorithm, ItemTypes.DosePermAs,
                     GetInputFactoryForTwoWaves(ItemTypes.DoseRateWave, Sensors.DoseDiode, ItemTypes.CurrentWave,
                                                Sensors.mA, New SIMetricPrefix(MetricPrefix.Milli)))
    End Sub

    ''' <summary>
    ''' Argument order matters: (Multi, DoseDiode) feeds DoseRatioAgmsByDD, while (DoseDiode, Multi)
    ''' feeds DoseRatioDDByAgms. Both sides filter on DoseRateWave.
    ''' </summary>
    Private Shared Function GetInputFactoryForTwoWaves(sensorNominator As SensorType, 
                                                       sensorDenominator As SensorType) _
        As TwoWavesAlgorithmInputFactory

        Dim sensorItemNomintor As New FilterInputForItemTypeAndSensorType(ItemTypes.DoseRateWave, sensorNominator)
        Dim sensorItemDenominator As New FilterInputForItemTypeAndSensorType(ItemTypes.DoseRateWave, sensorDenominator)
        Return New TwoWavesAlgorithmInputFactory(sensorItemNomintor, sensorItemDenominator)
    End Function

    ''' <summary>
    ''' General form with item types chosen freely. It passes prefixForDenominator on to the
    ''' factory, here a milli prefix for the mA current wave.
    ''' </summary>
    Private Shared Function GetInputFactoryForTwoWaves(itemNominator As ItemType, sensorNominator As SensorType,
                                                        itemDenominator As ItemType, sensorDenominator As SensorType,
                                                        prefixForDenominator As Prefix) _
        As TwoWavesAlgorithmInputFactory

        Dim sensorItemNomintor As New FilterInputForItemTypeAndSensorType(itemNominator, 
                                                                          sensorNominator)
        Dim sensorItemDenominator As New FilterInputForItemTypeAndSensorType(itemDenominator, 
                                                                             sensorDenominator)
        Return New TwoWavesAlgorithmInputFactory(sensorItemNomintor, sensorItemDenominator, prefixForDenominator)

    End Function

    ''' <summary>
    ''' The rate algorithm wraps the shared integral. Its inputs are chosen by unit, not item type:
    ''' Gy/s waves give DoseRate and A waves give CurrentRate.
    ''' </summary>
    Private Sub AddRates(ByVal integral As WaveIntegralAlgorithm)
        Dim rateAlgorithm As New WaveRateAlgorithm(integral)
        AddAlgorithm(rateAlgorithm, ItemTypes.DoseRate,
                     New WaveAlgorithmInputFactory(New FilterInputIncludeUnits(StandardUnits.GrayPerSecond)))

        AddAlgorithm(rateAlgorithm, ItemTypes.CurrentRate,
                     New WaveAlgorithmInputFactory(New FilterInputIncludeUnits(StandardUnits.Ampere)))
    End Sub

    ''' <summary>
    ''' The kV peak is built on the shared zero-excluding kV average, while the dose peak gets its
    ''' own plain WaveAverageAlgorithm. The kV input is picked by the Volt unit; the dose input is
    ''' picked by the DoseRateWave item type.
    ''' </summary>
    Private Sub AddAveragePeak(ByVal kvAverage As WaveAverageWithoutZeroAlgorithm)
        Dim kvPeak As New WavePeakAverageAlgorithm(kvAverage)
        Dim dosePeak As New WavePeakAverageAlgorithm(New WaveAverageAlgorithm)

        Dim peakInputFactory As New WaveAlgorithmInputFactory(New FilterInputIncludeUnits(StandardUnits.Volt))
        Dim averagePeakInputFactory As _
            New WaveAlgorithmInputFactory(New FilterInputIncludeItemTypes(ItemTypes.DoseRateWave))
        _algorithms.Add(New MeasurementItemFromAlgorithmFactory(kvPeak, ItemTypes.KiloVoltPeak, peakInputFactory))
        _averagePeakAlgorithms.Add(New MeasurementItemFromAlgorithmFactory(dosePeak, ItemTypes.PeakAverage, _
                                                                           averagePeakInputFactory))
    End Sub

    ''' <summary>
    ''' One minimum and one maximum instance are reused for kV, dose-rate and current waves.
    ''' </summary>
    Private Sub AddExtrema()
        Dim minimum As New WaveMinValueAlgorithm
        Dim maximum As New WaveMaxValueAlgorithm

        AddVoltExtrema(minimum, maximum)
        AddDoseRateExtrema(minimum, maximum)
        AddCurrentRateExtrema(minimum, maximum)
    End Sub

    ''' <summary>
    ''' One input factory object is shared by the minimum and maximum bindings.
    ''' </summary>
    Private Sub AddVoltExtrema(ByVal minimum As WaveMinValueAlgorithm, ByVal maximum As WaveMaxValueAlgorithm)
        Dim inputFactory As New WaveAlgorithmInputFactory _
            (New FilterInputIncludeItemTypes _
                 (ItemTypes.KVWave))
        AddAlgorithm(minimum, ItemTypes.KVMinimum, inputFactory)
        AddAlgorithm(maximum, ItemTypes.KVMaximum, inputFactory)
    End Sub

    Private Sub AddDoseRateExtrema(ByVal minimum As WaveMinValueAlgorithm, ByVal maximum As WaveMaxValueAlgorithm)
        Dim inputFactory As New WaveAlgorithmInputFactory _
            (New FilterInputIncludeItemTypes _
                 (ItemTypes.DoseRateWave))
        AddAlgorithm(minimum, ItemTypes.DoseRateMin, inputFactory)
        AddAlgorithm(maximum, ItemTypes.DoseRateMax, inputFactory)
    End Sub

    Private Sub AddCurrentRateExtrema(ByVal minimum As WaveMinValueAlgorithm, ByVal maximum As WaveMaxValueAlgorithm)
        Dim inputFactory As New WaveAlgorithmInputFactory _
            (New FilterInputIncludeItemTypes _
                 (ItemTypes.CurrentWave))
        AddAlgorithm(minimum, ItemTypes.CurrentRateMin, inputFactory)
        AddAlgorithm(maximum, ItemTypes.CurrentRateMax, inputFactory)
    End Sub

    ''' <summary>
    ''' Returns the instance so AddAveragePeak can build the kV peak on the same average.
    ''' </summary>
    Private Function AddKvAverage() As WaveAverageWithoutZeroAlgorithm
        Dim kvAverage As New WaveAverageWithoutZeroAlgorithm
        AddAlgorithm(kvAverage, ItemTypes.KVAverage,
                     New WaveAlgorithmInputFactory(
                         New FilterInputIncludeItemTypes(ItemTypes.KVWave)))
        Return kvAverage
    End Function

    ''' <summary>
    ''' The unit map sets the integral's result unit for each input unit: Gy/s integrates to Gy and
    ''' A to A·s. The two bindings below pick their inputs by these same key units.
    ''' </summary>
    Private Function AddIntegrals() As WaveIntegralAlgorithm
        Dim integral As New _
            WaveIntegralAlgorithm _
            (New Dictionary(Of AtomUnit, AtomUnit) _
             From {{StandardUnits.GrayPerSecond, StandardUnits.Gray}, {StandardUnits.Ampere, UnitDefinitions.AmpereSecond}})

        AddAlgorithm(integral, ItemTypes.Dose,
                     New WaveAlgorithmInputFactory(New FilterInputIncludeUnits(StandardUnits.GrayPerSecond)))
        AddAlgorithm(integral, ItemTypes.Current,
                     New WaveAlgorithmInputFactory(New FilterInputIncludeUnits(StandardUnits.Ampere)))
        Return integral
    End Function

    ''' <summary>
    ''' Three bindings share the DosePerTotalDose result type, one each for Multi, DoseDiode and
    ''' IonChamber, all using one algorithm instance.
    ''' </summary>
    Private Sub AddTotalDosePerDose(ByVal integral As WaveIntegralAlgorithm)
        Dim totalDosePerDose As New RatioFromIntegralPerBaseNumberAlgorithm(integral)
        AddAlgorithm(totalDosePerDose, ItemTypes.DosePerTotalDose, GetInputFactoryForWaveAndDouble(Sensors.Multi))

        AddAlgorithm(totalDosePerDose, ItemTypes.DosePerTotalDose, _
                     GetInputFactoryForWaveAndDouble(Sensors.DoseDiode))
        AddAlgorithm(totalDosePerDose, ItemTypes.DosePerTotalDose, _
        GetInputFactoryForWaveAndDouble(Sensors.IonChamber))
    End Sub

    ''' <summary>
    ''' Pulse dependency chain: total detection feeds typical detection. Typical detection feeds
    ''' average width, period duration, dynamic threshold and the per-pulse averages. Frequency and
    ''' duty cycle are built on the period and width instances.
    ''' </summary>
    Private Sub AddPulseResults()
        Dim totalPulseDetection As New PulseDetectionAlgorithm
        Dim typicalPulseDetection As New PulseTypicalDetectionAlgorithm(totalPulseDetection)
        Dim averagePulseWidth As New PulseAverageWidthAlgorithm(typicalPulseDetection)
        Dim pulsePeriodDuration As New PulsePeriodDurationAlgorithm(typicalPulseDetection)
        Dim dynamicPulseThreshold As _
            New PulseDynamicThresholdAlgorithm( _
                typicalPulseDetection)

        ' The call order below sets the order of the pulse collection: total count, count, average
        ' duration, repetition period, rate, duty cycle, dose per pulse, average maximum, mA
        ' average, kV average, threshold.
        AddPulseCounts(totalPulseDetection, typicalPulseDetection)
        AddPulseAverageWidth(averagePulseWidth)
        AddPulseAlgorithm(pulsePeriodDuration, ItemTypes.PulseRepetitionPeriod, GetInputFactoryForTriggerWave())
        AddPulseFrequency(pulsePeriodDuration)
        AddPulseDutyCycle(pulsePeriodDuration, averagePulseWidth)
        AddAverageDosePerPulse(typicalPulseDetection)
        AddAverageMaxDoseRatePerPulse(typicalPulseDetection)
        AddAverageMilliAmperePerPulse(typicalPulseDetection)
        AddAverageKiloVoltagePerPulse(typicalPulseDetection)
        AddPulseAlgorithm(dynamicPulseThreshold, ItemTypes.DynamicPulseThreshold, GetInputFactoryForTriggerWave())
    End Sub

    ''' <summary>
    ''' The two counts differ only in their detector: the TotalPulseCount binding counts from the
    ''' total detection instance, and the PulseCount binding counts from the typical one.
    ''' </summary>
    Private Sub AddPulseCounts(ByVal totalPulseDetection As PulseDetectionAlgorithm,
                               ByVal typicalPulseDetection As PulseTypicalDetectionAlgorithm)
        Dim totalPulseCount As _
            New PulseCountAlgorithm(totalPulseDetection)
        AddPulseAlgorithm(totalPulseCount, ItemTypes.TotalPulseCount, GetInputFactoryForTriggerWave())
        Dim pulseCount As _
            New PulseCountAlgorithm(typicalPulseDetection)
        AddPulseAlgorithm(pulseCount, ItemTypes.PulseCount, GetInputFactoryForTriggerWave())
    End Sub

    Private Sub AddPulseAverageWidth(ByVal averagePulseWidth As PulseAverageWidthAlgorithm)
        AddPulseAlgorithm(averagePulseWidth, ItemTypes.PulseAverageDuration, GetInputFactoryForTriggerWave())
    End Sub

    ''' <summary>
    ''' Frequency wraps the same period-duration instance that the PulseRepetitionPeriod binding
    ''' uses.
    ''' </summary>
    Private Sub AddPulseFrequency(ByVal pulsePeriodDuration As PulsePeriodDurationAlgorithm)
        Dim pulseFrequency As New PulseFrequencyAlgorithm(pulsePeriodDuration)
        AddPulseAlgorithm(pulseFrequency, ItemTypes.PulseRate, GetInputFactoryForTriggerWave())
    End Sub

    ''' <summary>
    ''' The constructor takes width first and period second, the reverse of this method's
    ''' parameters.
    ''' </summary>
    Private Sub AddPulseDutyCycle(ByVal pulsePeriodDuration As PulsePeriodDurationAlgorithm, _
                                  ByVal pulseAverageWidth As PulseAverageWidthAlgorithm)
        Dim pulseDutyCycle As New PulseDutyCycleAlgorithm(pulseAverageWidth, pulsePeriodDuration)
        AddPulseAlgorithm(pulseDutyCycle, ItemTypes.PulseDutyCylce, GetInputFactoryForTriggerWave())
    End Sub

    ''' <summary>
    ''' Uses the same unit map as AddIntegrals, but in a separate dictionary instance.
    ''' </summary>
    Private Sub AddAverageDosePerPulse(ByVal pulseDetection As PulseTypicalDetectionAlgorithm)
        Dim averageDosePerPulse As _
            New PulseAverageIntegralAlgorithm _
                (pulseDetection, New Dictionary(Of AtomUnit, AtomUnit) _
                 From {{StandardUnits.GrayPerSecond, StandardUnits.Gray}, {StandardUnits.Ampere, UnitDefinitions.AmpereSecond}})
        AddPulseAlgorithm(averageDosePerPulse, ItemTypes.DosePerPulse, GetInputFactoryForTriggerWaveWithoutOutputSensor())
    End Sub

    Private Sub AddAverageMaxDoseRatePerPulse(ByVal typicalPulseDetection As PulseTypicalDetectionAlgorithm)
        Dim pulseAverageMaximumDoseRate _
            As New PulseAverageMaxValueAlgorithm(typicalPulseDetection)
        AddPulseAlgorithm(pulseAverageMaximumDoseRate, ItemTypes.PulseAverageMax, _
                          GetInputFactoryForTriggerWaveWithoutOutputSensor())
    End Sub

    ''' <summary>
    ''' The first input is the CurrentWave, yet the trigger filter still pairs the trigger sensor
    ''' with DoseRateWave.
    ''' </summary>
    Private Sub AddAverageMilliAmperePerPulse(ByVal typicalPulseDetection As PulseTypicalDetectionAlgorithm)
        Dim milliAmperePerPulse As New PulseAverageValueAlgorithm(typicalPulseDetection)
        Dim milliAmperePerPulseInputSet As New TriggerWaveAndDoubleAlgorithmInputFactory( _
            New FilterInputIncludeItemTypes(ItemTypes.CurrentWave), _
            New FilterInputIncludeItemTypes(ItemTypes.BackgroundThreshold),
             New FilterInputForItemTypeAndTriggerItemType _
                 (ItemTypes.TriggerSensor, ItemTypes.DoseRateWave))
        ' Shares the PulseAverage result type with the kV binding below; the two differ only in
        ' the first input filter (CurrentWave versus KVWave).
        AddPulseAlgorithm(milliAmperePerPulse, ItemTypes.PulseAverage, milliAmperePerPulseInputSet)
    End Sub

    ''' <summary>
    ''' A separate PulseAverageValueAlgorithm instance is used here, although it wraps the same
    ''' typical detection as the mA average.
    ''' </summary>
    Private Sub AddAverageKiloVoltagePerPulse(ByVal typicalPulseDetection As PulseTypicalDetectionAlgorithm)
        Dim kiloVoltagePerPulse As New PulseAverageValueAlgorithm(typicalPulseDetection)
        Dim kiloVoltagePerPulseInputSet As New TriggerWaveAndDoubleAlgorithmInputFactory( _
            New FilterInputIncludeItemTypes(ItemTypes.KVWave), _
                New FilterInputIncludeItemTypes _
                    (ItemTypes.BackgroundThreshold),
                     New FilterInputForItemTypeAndTriggerItemType _
                         (ItemTypes.TriggerSensor, ItemTypes.DoseRateWave))
        AddPulseAlgorithm(kiloVoltagePerPulse, ItemTypes.PulseAverage, kiloVoltagePerPulseInputSet)
    End Sub
End Class
