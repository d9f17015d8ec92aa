' Builds the catalogue of measurement algorithms for a device, once and on demand. Each entry
' pairs an algorithm object with the item type it produces and with an input factory whose filters
' pick the waves or values it reads. SetupAlgorithms fills four lists: general wave results, the
' average-peak result, pulse results and other real-time results. It creates algorithm objects
' that depend on each other, such as a rate built on an integral or counts built on a shared pulse
' detector, and it hands shared instances to several entries. Each accessor of the four algorithm
' lists first calls Init, which runs that setup at most once under a lock, and
' ParametrizedAlgorithms also joins the lists into one cached collection.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Algorithms
Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes

    ''' <summary>
    '''     Specifies which classes should be used with this device.
    ''' Creates Algorithms.
    ''' </summary>
    Public Class MeasurementCreatorConfiguration
        Implements IParametrizeAVirtualMeasurement

        ''' <summary>
        ''' All Algorithms with text and measurement item type
        ''' </summary>
        Private ReadOnly _algorithms As New Collections.ObjectModel.Collection(Of MeasurementItemFromAlgorithmFactory)

        ''' <summary>
        ''' Holds only the PeakAverage entry on dose-rate waves added by AddAveragePeak; the
        ''' kilovolt peak built in the same method goes into _algorithms instead.
        ''' </summary>
        Private ReadOnly _averagePeakAlgorithms As New Collections.ObjectModel.Collection(Of MeasurementItemFromAlgorithmFactory)

        ''' <summary>
        ''' Filled through AddOtherAlgorithm and holds the FWHM interval and FWHM entries, both fed
        ''' by the trigger-wave input factory.
        ''' </summary>
        Private ReadOnly _otherAlgorithmsForRealTimeMeasurement As New Collections.ObjectModel.Collection(Of MeasurementItemFromAlgorithmFactory)
        ''' <summary>
        ''' Filled through AddPulseAlgorithm with the entries built on the shared pulse detectors
        ''' and the main signal interval; derived classes reach it mutably through
        ''' InternalPulseAlgorithms.
        ''' </summary>
        Private ReadOnly _pulseAlgorithms As New Collections.ObjectModel.Collection(Of MeasurementItemFromAlgorithmFactory)
        ''' <summary>
        ''' Concatenation of the four lists, built by InitAllAlgorithms on the first
        ''' ParametrizedAlgorithms read and reused afterwards; Nothing until then.
        ''' </summary>
        Private _allAlgorithms As Collections.ObjectModel.ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)

        ''' <summary>
        ''' Set to True before SetupAlgorithms runs, so a re-entrant Init on the same thread
        ''' (SyncLock is re-entrant) does not start setup again, and a setup that throws is not run
        ''' a second time.
        ''' </summary>
        Private _initialized As Boolean

        ''' <summary>
        ''' Serialises the first-time setup in Init across threads.
        ''' </summary>
        Private ReadOnly _lock As New Object()

        Public ReadOnly Property AlgorithmsWithoutPulseAlgorithms() As Collections.ObjectModel.ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)
            Get
                ' Init comes first so the list is populated on first read; the returned wrapper is
                ' a read-only view over the live collection, not a copy.
                Init()
                Return New Collections.ObjectModel.ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)(Me._algorithms)
            End Get
        End Property

        Public ReadOnly Property AveragePeakAlgorithms() As Collections.ObjectModel.ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)
            Get
                ' Same lazy pattern; after setup this list contains only the dose-rate PeakAverage
                ' entry.
                Init()
                Return New Collections.ObjectModel.ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)(Me._averagePeakAlgorithms)
            End Get
        End Property

        ''' <summary>
        ''' Fixed item type reported to the virtual-measurement interface; it needs no setup, so
        ''' Init is not called here.
        ''' </summary>
        Public ReadOnly Property [DurationItemType]() As ItemType Implements IParametrizeAVirtualMeasurement.[DurationItemType]
            Get
                Return ItemTypes.Duration
            End Get
        End Property

        ''' <summary>
        ''' Overridable so a derived device can copy another set of item types; it returns the
        ''' predefined list as it stands, without running setup.
        ''' </summary>
        Public Overridable ReadOnly Property ItemTypesToCopy() As Collections.ObjectModel.ReadOnlyCollection(Of ItemType) Implements IParametrizeAVirtualMeasurement.ItemTypesToCopy
            Get
                Return ItemTypes.VirtualMeasurementCopyItemTypes
            End Get
        End Property

        ''' <summary>
        '''     Algorithms for _averagePeakAlgorithms are not in this collection
        ''' </summary>
        Public ReadOnly Property OtherAlgorithmsForRealTimeMeasurement() As Collections.ObjectModel.ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)
            Get
                ' After setup this holds the two FWHM entries.
                Init()
                Return New Collections.ObjectModel.ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)(Me._otherAlgorithmsForRealTimeMeasurement)
            End Get
        End Property

        ''' <summary>
        '''     Algorithms set up which are only activated in certain circumstances
        '''     all Algorithms
        ''' </summary>
        Public Overridable ReadOnly Property ParametrizedAlgorithms() As Collections.ObjectModel.ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory) Implements IParametrizeAVirtualMeasurement.ParametrizedAlgorithms
            Get
                ' Both calls are needed in this order: Init fills the four lists, then
                ' InitAllAlgorithms joins them; the other order would cache an empty collection.
                Init()
                InitAllAlgorithms()
                ' Returns the same cached instance on each call, so entries added through
                ' InternalPulseAlgorithms after the first read do not appear here.
                Return _allAlgorithms
            End Get
        End Property

        Public ReadOnly Property PulseAlgorithms() As Collections.ObjectModel.ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)
            Get
                Init()
                Return New Collections.ObjectModel.ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)(Me._pulseAlgorithms)
            End Get
        End Property

        ''' <summary>
        ''' Unlike PulseAlgorithms, this returns the mutable pulse list itself, so derived classes
        ''' can add or remove pulse entries after setup.
        ''' </summary>
        Protected ReadOnly Property InternalPulseAlgorithms() As Collections.ObjectModel.Collection(Of MeasurementItemFromAlgorithmFactory)
            Get
                Init()
                Return Me._pulseAlgorithms
            End Get
        End Property

        ''' <summary>
        ''' Does no work: setup waits until a list property is first read, so the overridable
        ''' factory methods are first called then, not during construction.
        ''' </summary>
        Sub New()
        End Sub

        ''' <summary>
        ''' The MainSignalInterval item this registers is what the MainSignalInterval filters in the
        ''' trigger-wave, current and kV input factories select.
        ''' </summary>
        Protected Overridable Sub AddMainSignalIntervalAlgorithm()
            Dim algorithm = New MainSignalIntervalAlgorithm
            AddPulseAlgorithm(algorithm, ItemTypes.MainSignalInterval, GetInputFactoryForMainSignalInterval())
        End Sub

        ''' <summary>
        ''' Pulse input built from the CurrentWave, followed by the background threshold, the main
        ''' signal interval and the trigger-sensor dose-rate wave, the same trailing filters as the
        ''' other trigger-wave factories.
        ''' </summary>
        Protected Overridable Function GetCurrentWaveInputFactory() As TriggerWaveAndDoubleAlgorithmInputFactory
            Return New TriggerWaveAndDoubleAlgorithmInputFactory(New FilterInputIncludeItemTypes(ItemTypes.CurrentWave), _
                                                                 New FilterInputIncludeItemTypes(ItemTypes.BackgroundThreshold), _
                                                                 New FilterInputIncludeItemTypes(ItemTypes.MainSignalInterval), _
                                                                 New FilterInputForItemTypeAndTriggerItemType(ItemTypes.TriggerSensor, ItemTypes.DoseRateWave))
        End Function

        ''' <summary>
        ''' Used by most pulse entries; its first and fourth filters both select the trigger
        ''' sensor's dose-rate wave, and it alone also passes Sensors.Digitizer.
        ''' </summary>
        Protected Overridable Function GetInputFactoryForTriggerWave() As TriggerWaveAndDoubleAlgorithmInputFactory
            Return New TriggerWaveAndDoubleAlgorithmInputFactory( _
                                New FilterInputForItemTypeAndTriggerItemType(ItemTypes.TriggerSensor, ItemTypes.DoseRateWave), _
                                New FilterInputIncludeItemTypes(ItemTypes.BackgroundThreshold), _
                                New FilterInputIncludeItemTypes(ItemTypes.MainSignalInterval), _
                                New FilterInputForItemTypeAndTriggerItemType(ItemTypes.TriggerSensor, ItemTypes.DoseRateWave), _
                                Sensors.Digitizer)
        End Function

        ''' <summary>
        ''' Differs from GetInputFactoryForTriggerWave in its first filter, which takes any
        ''' DoseRateWave and not only the trigger sensor's, and in passing no sensor; used for dose
        ''' per pulse and max dose rate per pulse.
        ''' </summary>
        Protected Overridable Function GetInputFactoryForTriggerWaveWithoutOutputSensor() As TriggerWaveAndDoubleAlgorithmInputFactory
            Return New TriggerWaveAndDoubleAlgorithmInputFactory( _
                                 New FilterInputIncludeItemTypes(ItemTypes.DoseRateWave), _
                                 New FilterInputIncludeItemTypes(ItemTypes.BackgroundThreshold), _
                                 New FilterInputIncludeItemTypes(ItemTypes.MainSignalInterval), _
                                 New FilterInputForItemTypeAndTriggerItemType(ItemTypes.TriggerSensor, ItemTypes.DoseRateWave))
        End Function

        ''' <summary>
        ''' Same shape as GetCurrentWaveInputFactory, with the KVWave as first input.
        ''' </summary>
        Protected Overridable Function GetKvWaveInputFactory() As TriggerWaveAndDoubleAlgorithmInputFactory
            Return New TriggerWaveAndDoubleAlgorithmInputFactory(New FilterInputIncludeItemTypes(ItemTypes.KVWave), _
                                                                 New FilterInputIncludeItemTypes(ItemTypes.BackgroundThreshold), _
                                                                 New FilterInputIncludeItemTypes(ItemTypes.MainSignalInterval), _
                                                                 New FilterInputForItemTypeAndTriggerItemType(ItemTypes.TriggerSensor, ItemTypes.DoseRateWave))
        End Function

        ''' <summary>
        ''' Shared helper behind AddAlgorithm, AddOtherAlgorithm and AddPulseAlgorithm; it appends
        ''' without checking for duplicates, so one algorithm instance can appear in many entries.
        ''' </summary>
        Private Shared Sub Add(ByVal collection As Collections.ObjectModel.Collection(Of MeasurementItemFromAlgorithmFactory), _
                               ByVal algorithm As IAlgorithmBase, _
                               ByVal resultItemType As ItemType, _
                               ByVal inputFactory As IMakeInputs)
            collection.Add(New MeasurementItemFromAlgorithmFactory(algorithm, _
                                                               resultItemType, _
                                                               inputFactory))
        End Sub

        ''' <summary>
        ''' Selects the two double values PrePulseDuration and TotalDuration that the main signal
        ''' interval is computed from.
        ''' </summary>
        Protected Overridable Function GetInputFactoryForMainSignalInterval() As SeveralItemsAlgorithmInputFactory(Of Values.ValueOfDouble)
            Return New SeveralItemsAlgorithmInputFactory(Of Values.ValueOfDouble)( _
                            New FilterInputIncludeItemTypes(ItemTypes.PrePulseDuration, _
                                ItemTypes.TotalDuration))
        End Function

        ''' <summary>
        ''' Builds a numerator and denominator pair of DoseRateWave filters that differ only by
        ''' sensor type, so a ratio divides the same quantity from two sensors.
        ''' </summary>
        Private Shared Function GetInputFactoryForTwoDoseWaves(ByVal sensorNominator As SensorType, ByVal sensorDenominator As SensorType) As Algorithms.Management.TwoWavesAlgorithmInputFactory
            Dim NominatorFilter As New FilterInputForItemTypeAndSensorType(ItemTypes.DoseRateWave, sensorNominator)
            Dim DenominatorFilter As New FilterInputForItemTypeAndSensorType(ItemTypes.DoseRateWave, _
                                    sensorDenominator)

            Return New TwoWavesAlgorithmInputFactory(NominatorFilter, DenominatorFilter)

        End Function

        ''' <summary>
        ''' Same as GetInputFactoryForTwoDoseWaves, but for dose-area-product rate waves.
        ''' </summary>
        Private Shared Function GetInputFactoryForTwoDapWaves(ByVal sensorNominator As SensorType, ByVal sensorDenominator As SensorType) As TwoWavesAlgorithmInputFactory
            Dim NominatorFilter As New FilterInputForItemTypeAndSensorType(ItemTypes.DoseAreaProductRateWave, sensorNominator)
            Dim DenominatorFilter As New FilterInputForItemTypeAndSensorType(ItemTypes.DoseAreaProductRateWave, _
                                    sensorDenominator)

            Return New TwoWavesAlgorithmInputFactory(NominatorFilter, DenominatorFilter)

        End Function

        ''' <summary>
        ''' Enables two waves of the same measurement item type but 2 different sensor types to be fed
        '''   into the algorithm.
        ''' </summary>
        ''' <param name="itemNominator">The itemtype of the wave to use as the nominator.</param>
        ''' <param name="sensorNominator">The sensor type of the wave to use as the nominator.</param>
        ''' <param name="itemDenominator">The itemtype of the wave to use as the denominator.</param>
        ''' <param name="sensorDenominator">The sensor type of the wave to use as the denominator.</param>
        ''' <param name="prefixForDenominator">
        ''' This unit or metric prefix is applied to the denominator before executing the 
        ''' division in the algorithm.
        ''' </param>
        Private Shared Function GetInputFactoryForTwoWaves(ByVal itemNominator As ItemType, _
            ByVal sensorNominator As SensorType, _
            ByVal itemDenominator As ItemType, _
            ByVal sensorDenominator As SensorType, _
            ByVal prefixForDenominator As SIMetricPrefix) _
            As TwoWavesAlgorithmInputFactory
            ' Unlike the two helpers above, the item types may differ, e.g. a dose-rate wave over
            ' a current wave, and the prefix is handed on for the denominator.
            Dim nominatorFilter As New FilterInputForItemTypeAndSensorType(itemNominator, sensorNominator)
            Dim denominatorFilter As New FilterInputForItemTypeAndSensorType(itemDenominator, sensorDenominator)
            Return New TwoWavesAlgorithmInputFactory(nominatorFilter, denominatorFilter, prefixForDenominator)

        End Function

        ''' <summary>
        ''' Pairs a sensor's DoseRateWave with its TotalDose value, both filtered on the same sensor
        ''' type.
        ''' </summary>
        Private Shared Function GetInputFactoryForWaveAndDouble(ByVal sensorType As SensorType) As Algorithms.Management.WaveAndDoubleAlgorithmInputFactory
            Dim waveFilter As New FilterInputForItemTypeAndSensorType(ItemTypes.DoseRateWave, sensorType)
            Dim doubleFilter As New FilterInputForItemTypeAndSensorType(ItemTypes.TotalDose, sensorType)

            Return New WaveAndDoubleAlgorithmInputFactory(waveFilter, doubleFilter)

        End Function

        ''' <summary>
        ''' Adds to the general list returned by AlgorithmsWithoutPulseAlgorithms.
        ''' </summary>
        Private Sub AddAlgorithm(ByVal algorithm As IAlgorithmBase, _
                                 ByVal resultItemType As ItemType, _
                                 ByVal inputFactory As IMakeInputs)
            Add(Me._algorithms, algorithm, resultItemType, inputFactory)
        End Sub

        ''' <summary>
        ''' Averages the integral of each typical pulse and converts units through the dictionary: a
        ''' pulse on a Gy/s wave yields a value in Gy, one on an A wave a value in A·s.
        ''' </summary>
        Private Sub AddAverageDosePerPulse(ByVal pulseDetection As Algorithms.PulseTypicalDetectionAlgorithm)
            ' Note: the following dictionary is in the dose part, so use dose unit GSpS instead of  DoseRate unit GyS
            Dim dosePerPulse As New Algorithms.PulseAverageIntegralAlgorithm(pulseDetection, _
                 New Dictionary(Of AtomUnit, AtomUnit) _
                 From { _
                     {StandardUnits.GrayPerSecond, StandardUnits.Gray}, _
                     {StandardUnits.Ampere, UnitDefinitions.AmpereSecond} _
                 })
            ' The factory without the output sensor lets any dose-rate wave be the first input,
            ' not only the trigger sensor's.
            AddPulseAlgorithm(dosePerPulse, ItemTypes.DosePerPulse, GetInputFactoryForTriggerWaveWithoutOutputSensor)
        End Sub

        ''' <summary>
        ''' Registers under the same PulseAverage item type as the milliampere average, with its own
        ''' algorithm instance; only the KV-wave input factory tells the two entries apart.
        ''' </summary>
        Private Sub AddAverageKiloVoltagePerPulse(ByVal typicalPulseDetection As PulseTypicalDetectionAlgorithm)
            Dim kvAverage As New PulseAverageValueAlgorithm(typicalPulseDetection)
            Dim kvFactory As TriggerWaveAndDoubleAlgorithmInputFactory = GetKvWaveInputFactory()
            AddPulseAlgorithm(kvAverage, ItemTypes.PulseAverage, kvFactory)
        End Sub

        Private Sub AddAverageMaxDoseRatePerPulse(ByVal typicalPulseDetection As PulseTypicalDetectionAlgorithm)
            Dim doseRateAverage As New PulseAverageMaxValueAlgorithm(typicalPulseDetection)
            AddPulseAlgorithm(doseRateAverage, ItemTypes.PulseAverageMax, GetInputFactoryForTriggerWaveWithoutOutputSensor)
        End Sub

        ''' <summary>
        ''' Counterpart of the kV average: same PulseAverage item type, its own instance, but fed by
        ''' the current-wave factory.
        ''' </summary>
        Private Sub AddAverageMilliAmperePerPulse(ByVal typicalPulseDetection As PulseTypicalDetectionAlgorithm)
            Dim currentAverage As New PulseAverageValueAlgorithm(typicalPulseDetection)
            Dim currentFactory As TriggerWaveAndDoubleAlgorithmInputFactory = GetCurrentWaveInputFactory()
            AddPulseAlgorithm(currentAverage, ItemTypes.PulseAverage, currentFactory)
        End Sub

        ''' <summary>
        ''' The kV peak average builds on the zero-skipping kV average and picks waves by the volt
        ''' unit, while the dose-rate peak average gets its own plain average; the two results land
        ''' in different lists.
        ''' </summary>
        Private Sub AddAveragePeak(ByVal kvAverage As WaveAverageWithoutZeroAlgorithm)
            Dim peakAverage As New WavePeakAverageAlgorithm(kvAverage)
            Dim noBackgroundPeakAverage As New WavePeakAverageAlgorithm(New WaveAverageAlgorithm)
            Dim kvInputFactory As New WaveAlgorithmInputFactory(New FilterInputIncludeUnits(StandardUnits.Volt))
            Dim doseRateInputFactory As New WaveAlgorithmInputFactory(New FilterInputIncludeItemTypes(ItemTypes.DoseRateWave))

            Me._algorithms.Add(New MeasurementItemFromAlgorithmFactory(peakAverage, ItemTypes.KiloVoltPeak, kvInputFactory))
            Me._averagePeakAlgorithms.Add(New MeasurementItemFromAlgorithmFactory(noBackgroundPeakAverage, _
                        ItemTypes.PeakAverage, _
                        doseRateInputFactory))
        End Sub

        Private Sub AddCurrentRateExtrema(ByVal minimum As Algorithms.WaveMinValueAlgorithm, ByVal maximum As Algorithms.WaveMaxValueAlgorithm)
            Dim inputFactory As New WaveAlgorithmInputFactory( _
                New FilterInputIncludeItemTypes(ItemTypes.CurrentWave))

            AddAlgorithm(minimum, ItemTypes.CurrentRateMin, inputFactory)
            AddAlgorithm(maximum, ItemTypes.CurrentRateMax, inputFactory)
        End Sub

        Private Sub AddDoseRateExtrema(ByVal minimum As Algorithms.WaveMinValueAlgorithm, ByVal maximum As Algorithms.WaveMaxValueAlgorithm)
            Dim inputFactory As New WaveAlgorithmInputFactory( _
                New FilterInputIncludeItemTypes(ItemTypes.DoseRateWave))

            AddAlgorithm(minimum, ItemTypes.DoseRateMin, inputFactory)
            AddAlgorithm(maximum, ItemTypes.DoseRateMax, inputFactory)
        End Sub

        ''' <summary>
        ''' One DoseRatioAlgorithm instance, built on the shared integral, serves all eight entries;
        ''' each entry's filter pair decides which waves are divided.
        ''' </summary>
        Private Sub AddDoseRatios(ByVal waveIntegralAlgorithm As Algorithms.WaveIntegralAlgorithm)
            Dim doseRatioAlgorithm As New DoseRatioAlgorithm(waveIntegralAlgorithm)

            ' The numerator sensor comes first: DoseDiode over Multi, DoseDiode over IonChamber,
            ' then IonChamber over Multi.
            AddAlgorithm(doseRatioAlgorithm, ItemTypes.DoseRatioDDByAgms, GetInputFactoryForTwoDoseWaves(Sensors.DoseDiode, Sensors.Multi))
            AddAlgorithm(doseRatioAlgorithm, ItemTypes.DoseRatioDDByIC, GetInputFactoryForTwoDoseWaves(Sensors.DoseDiode, Sensors.IonChamber))
            AddAlgorithm(doseRatioAlgorithm, ItemTypes.DoseRatioICByAgms, GetInputFactoryForTwoDoseWaves(Sensors.IonChamber, Sensors.Multi))

            ' DosePermAs is registered three times, once per dose sensor (Multi, IonChamber,
            ' DoseDiode); each divides that sensor's dose-rate wave by the mA sensor's current
            ' wave, with a milli prefix on the denominator to match the per-mAs result.
            AddAlgorithm(doseRatioAlgorithm, ItemTypes.DosePermAs, GetInputFactoryForTwoWaves(ItemTypes.DoseRateWave, Sensors.Multi, ItemTypes.CurrentWave, Sensors.mA, New SIMetricPrefix(MetricPrefix.milli)))
            AddAlgorithm(doseRatioAlgorithm, ItemTypes.DosePermAs, GetInputFactoryForTwoWaves(ItemTypes.DoseRateWave, Sensors.IonChamber, ItemTypes.CurrentWave, Sensors.mA, New SIMetricPrefix(MetricPrefix.milli)))
            AddAlgorithm(doseRatioAlgorithm, ItemTypes.DosePermAs, GetInputFactoryForTwoWaves(ItemTypes.DoseRateWave, Sensors.DoseDiode, ItemTypes.CurrentWave, Sensors.mA, New SIMetricPrefix(MetricPrefix.milli)))

            ' Same pattern for the dose-area-product and dose-length-product rate waves of their
            ' chambers.
            AddAlgorithm(doseRatioAlgorithm, ItemTypes.DoseAreaProductPermAs, GetInputFactoryForTwoWaves(ItemTypes.DoseAreaProductRateWave, Sensors.DAPChamber, ItemTypes.CurrentWave, Sensors.mA, New SIMetricPrefix(MetricPrefix.milli)))
            AddAlgorithm(doseRatioAlgorithm, ItemTypes.DoseLengthProductPermAs, GetInputFactoryForTwoWaves(ItemTypes.DoseLengthProductRateWave, Sensors.DLPChamber, ItemTypes.CurrentWave, Sensors.mA, New SIMetricPrefix(MetricPrefix.milli)))
        End Sub

        ''' <summary>
        ''' One minimum and one maximum instance serve kV, dose rate and current; only the input
        ''' factory changes, and the same maximum later feeds the FWHM entries.
        ''' </summary>
        Private Sub AddExtrema(ByVal maximum As Algorithms.WaveMaxValueAlgorithm)
            Dim minimum As New Algorithms.WaveMinValueAlgorithm()
            AddVoltExtrema(minimum, maximum)
            AddDoseRateExtrema(minimum, maximum)
            AddCurrentRateExtrema(minimum, maximum)
        End Sub

        ''' <summary>
        ''' The FWHM interval builds on the shared maximum and the FWHM on that interval, so both
        ''' reuse the maximum instance registered for the extrema.
        ''' </summary>
        Private Sub AddFWHMResults(ByVal maximum As Algorithms.WaveMaxValueAlgorithm, ByVal integral As Algorithms.WaveIntegralAlgorithm)
            Dim fwhmInterval As New Algorithms.WaveFWHMIntervalAlgorithm(maximum)
            Dim fwhm As New Algorithms.WaveFWHMAlgorithm(fwhmInterval)

            ' Both go into the other real-time list, not the pulse list.
            AddOtherAlgorithm(fwhmInterval, ItemTypes.FWHMInterval, GetInputFactoryForTriggerWave)
            AddOtherAlgorithm(fwhm, ItemTypes.FullWidthHalfMax, GetInputFactoryForTriggerWave)
        End Sub

        ''' <summary>
        ''' Creates one integral algorithm and registers it for four results, each picked by the
        ''' wave's rate unit; the instance is returned so rates and dose ratios build on it.
        ''' </summary>
        Private Function AddIntegrals() As Algorithms.WaveIntegralAlgorithm

            ' Maps each rate unit to the unit of its time integral: Gy/s to Gy, A to A·s,
            ' Gy·m²/s to Gy·m², and Gy·m/s to Gy·m.
            Dim integral As New WaveIntegralAlgorithm _
                (New Dictionary(Of AtomUnit, AtomUnit) _
                    From { _
                        {StandardUnits.GrayPerSecond, StandardUnits.Gray}, _
                        {StandardUnits.Ampere, UnitDefinitions.AmpereSecond}, _
                        {UnitDefinitions.GraySquareMeterPerSecond, UnitDefinitions.GraySquareMeter}, _
                        {UnitDefinitions.GrayMeterPerSecond, UnitDefinitions.GrayMeter} _
                    })
            ' Example: a wave in Gy/s passes this unit filter, and its integral, in Gy, becomes
            ' the Dose item.
            AddAlgorithm(integral, ItemTypes.Dose, New WaveAlgorithmInputFactory( _
                                New FilterInputIncludeUnits(StandardUnits.GrayPerSecond)))
            AddAlgorithm(integral, ItemTypes.Current, New WaveAlgorithmInputFactory( _
                                New FilterInputIncludeUnits(StandardUnits.Ampere)))
            AddAlgorithm(integral, ItemTypes.DoseAreaProduct, New WaveAlgorithmInputFactory( _
                New FilterInputIncludeUnits(UnitDefinitions.GraySquareMeterPerSecond)))
            AddAlgorithm(integral, ItemTypes.DoseLengthProduct, New WaveAlgorithmInputFactory( _
                    New FilterInputIncludeUnits(UnitDefinitions.GrayMeterPerSecond)))
            Return integral
        End Function

        ''' <summary>
        ''' Result is only available if interval is available.
        ''' Only results can be calculated that do not rely on FreeRun interval
        ''' </summary>
        Private Function AddKvAverage() As WaveAverageWithoutZeroAlgorithm
            ' Returned so AddAveragePeak can build the kilovolt peak average on this same
            ' instance.
            Dim average As New WaveAverageWithoutZeroAlgorithm
            AddAlgorithm(average, ItemTypes.KVAverage, New WaveAlgorithmInputFactory(New FilterInputIncludeItemTypes(ItemTypes.KVWave)))
            Return average
        End Function

        ''' <summary>
        ''' Adds to the list returned by OtherAlgorithmsForRealTimeMeasurement.
        ''' </summary>
        Private Sub AddOtherAlgorithm(ByVal algorithm As IAlgorithmBase, ByVal resultItemType As ItemType, ByVal inputFactory As IMakeInputs)
            Add(Me._otherAlgorithmsForRealTimeMeasurement, algorithm, resultItemType, inputFactory)
        End Sub

        ''' <summary>
        ''' Adds to the list returned by PulseAlgorithms and InternalPulseAlgorithms.
        ''' </summary>
        Private Sub AddPulseAlgorithm(ByVal algorithm As IAlgorithmBase, ByVal resultItemType As ItemType, ByVal inputFactory As IMakeInputs)
            Add(Me._pulseAlgorithms, algorithm, resultItemType, inputFactory)
        End Sub

        Private Sub AddPulseAverageWidth(ByVal averagePulseWidth As PulseAverageWidthAlgorithm)
            AddPulseAlgorithm(averagePulseWidth, ItemTypes.PulseAverageDuration, GetInputFactoryForTriggerWave)
        End Sub

        ''' <summary>
        ''' TotalPulseCount counts with the total detector, while PulseCount uses the typical-pulse
        ''' detector built on top of it.
        ''' </summary>
        Private Sub AddPulseCounts(ByVal totalPulseDetection As PulseDetectionAlgorithm, ByVal typicalPulseDetection As PulseTypicalDetectionAlgorithm)
            Dim totalPulseCount As New PulseCountAlgorithm(totalPulseDetection)
            AddPulseAlgorithm(totalPulseCount, ItemTypes.TotalPulseCount, GetInputFactoryForTriggerWave)
            Dim pulseCount As New PulseCountAlgorithm(typicalPulseDetection)
            AddPulseAlgorithm(pulseCount, ItemTypes.PulseCount, GetInputFactoryForTriggerWave)
        End Sub

        ''' <summary>
        ''' PulseRate is derived from the same period-duration instance that is registered
        ''' separately for PulseRepetitionPeriod.
        ''' </summary>
        Private Sub AddPulseFrequency(ByVal pulsePeriodDuration As Algorithms.PulsePeriodDurationAlgorithm)
            Dim pulseFrequency As New PulseFrequencyAlgorithm(pulsePeriodDuration)
            AddPulseAlgorithm(pulseFrequency, ItemTypes.PulseRate, GetInputFactoryForTriggerWave)
        End Sub

        ''' <summary>
        ''' Builds one detection chain for all pulse entries: the total detector feeds the typical
        ''' detector, which feeds width, period, dynamic threshold, counts and the per-pulse
        ''' averages.
        ''' </summary>
        Private Sub AddPulseResults()
            Dim totalPulseDetection As New Algorithms.PulseDetectionAlgorithm()
            Dim typicalPulseDetection As New Algorithms.PulseTypicalDetectionAlgorithm(totalPulseDetection)
            Dim averagePulseWidth As New PulseAverageWidthAlgorithm(typicalPulseDetection)
            Dim pulsePeriodDuration As New PulsePeriodDurationAlgorithm(typicalPulseDetection)
            Dim dynamicPulseThreshold As New PulseDynamicThresholdAlgorithm(typicalPulseDetection)

            ' Registered first among the pulse entries; its MainSignalInterval result is what the
            ' trigger-wave factories select.
            AddMainSignalIntervalAlgorithm()
            AddPulseCounts(totalPulseDetection, typicalPulseDetection)
            AddPulseAverageWidth(averagePulseWidth)

            AddPulseAlgorithm(pulsePeriodDuration, ItemTypes.PulseRepetitionPeriod, GetInputFactoryForTriggerWave)

            AddPulseFrequency(pulsePeriodDuration)

            AddAverageDosePerPulse(typicalPulseDetection)
            AddAverageMaxDoseRatePerPulse(typicalPulseDetection)

            AddAverageMilliAmperePerPulse(typicalPulseDetection)
            AddAverageKiloVoltagePerPulse(typicalPulseDetection)

            AddPulseAlgorithm(dynamicPulseThreshold, ItemTypes.DynamicPulseThreshold, GetInputFactoryForTriggerWave)
        End Sub

        ''' <summary>
        ''' The rate algorithm takes the shared integral, and each entry uses the same unit filter
        ''' as its integral entry, so a Gy/s wave gives both Dose and DoseRate.
        ''' </summary>
        Private Sub AddRates(ByVal integral As Algorithms.WaveIntegralAlgorithm)
            Dim rate As New Algorithms.WaveRateAlgorithm(integral)

            AddAlgorithm(rate, ItemTypes.DoseRate, New WaveAlgorithmInputFactory(New FilterInputIncludeUnits(StandardUnits.GrayPerSecond)))
            AddAlgorithm(rate, ItemTypes.CurrentRate, New WaveAlgorithmInputFactory(New FilterInputIncludeUnits(StandardUnits.Ampere)))
            AddAlgorithm(rate, ItemTypes.DoseAreaProductRate, New WaveAlgorithmInputFactory(New FilterInputIncludeUnits(UnitDefinitions.GraySquareMeterPerSecond)))
            AddAlgorithm(rate, ItemTypes.DoseLengthProductRate, New WaveAlgorithmInputFactory(New FilterInputIncludeUnits(UnitDefinitions.GrayMeterPerSecond)))
        End Sub

        Private Sub AddVoltExtrema(ByVal minimum As Algorithms.WaveMinValueAlgorithm, ByVal maximum As Algorithms.WaveMaxValueAlgorithm)
            Dim inputFactory As New WaveAlgorithmInputFactory( _
                New FilterInputIncludeItemTypes(ItemTypes.KVWave))

            AddAlgorithm(minimum, ItemTypes.KVMinimum, inputFactory)
            AddAlgorithm(maximum, ItemTypes.KVMaximum, inputFactory)
        End Sub

        ''' <summary>
        ''' Called at the start of each list accessor; the lock makes concurrent first reads wait
        ''' until setup has finished, so they never see half-filled lists.
        ''' </summary>
        Private Sub Init()
            SyncLock Me._lock
                If Not Me._initialized Then
                    Me._initialized = True
                    SetupAlgorithms()
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Must run after Init; once _allAlgorithms is set, later changes to the four lists are not
        ''' picked up.
        ''' </summary>
        Private Sub InitAllAlgorithms()
            If Me._allAlgorithms Is Nothing Then
                ' The order is general, average peak, pulse, then other entries, each kept in its
                ' registration order.
                Dim allAlgorithms As New Generic.List(Of MeasurementItemFromAlgorithmFactory)
                allAlgorithms.AddRange(Me._algorithms)
                allAlgorithms.AddRange(Me._averagePeakAlgorithms)
                allAlgorithms.AddRange(Me._pulseAlgorithms)
                allAlgorithms.AddRange(Me._otherAlgorithmsForRealTimeMeasurement)

                Me._allAlgorithms = New Collections.ObjectModel.ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)(allAlgorithms)
            End If
        End Sub

        ''' <summary>
        ''' Order matters, because each later step receives an earlier instance: the integral comes
        ''' before rates and dose ratios, the kV average before the peak average, and the maximum
        ''' before the extrema and FWHM entries.
        ''' </summary>
        Private Sub SetupAlgorithms()

            Dim integral As WaveIntegralAlgorithm = AddIntegrals()
            AddRates(integral)

            Dim kvAverage As WaveAverageWithoutZeroAlgorithm = AddKvAverage()
            AddAveragePeak(kvAverage)

            Dim maximum As New Algorithms.WaveMaxValueAlgorithm()
            AddExtrema(maximum)

            ' Pulse entries take no earlier instance; they build their own detectors.
            AddPulseResults()

            AddDoseRatios(integral)

            AddFWHMResults(maximum, integral)
        End Sub

    End Class

End Namespace
