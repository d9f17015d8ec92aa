' Turns raw wave arrays from a broker response into wave items on the measurement, and subclasses
' choose the concrete ValueOfWave through CreateValueOfWave. UpdateWaveResults is the entry point.
' For each raw wave it resolves type and sensor, rescales some wave kinds in place, builds
' WaveData from the sample rate and trigger start in the metadata, and stores the value. A valid
' wave also gets pre- and post-main-signal interval items, bounded by the trigger start and stop
' indexes, while an invalid one is stored as ValueEmpty. Health becomes Error when waves arrive
' without any metadata, and an UnknownError state is reset to Ok at the end.
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions
Imports DeviceStrings = Talbelia.Astatine.Klondike.My.Resources.DeviceStrings

Public MustInherit Class MeasurementWaveResultTranslatorBase
    Inherits MeasurementResultTranslatorBase

    ''' <summary>
    ''' Metadata keys looked up in rawWaveData; WaveAndMetaDataAreValid checks that each is present
    ''' and numeric before it is used.
    ''' </summary>
    Private Const SamplesPerSecond As String = "DgSamplesPerSecond"
    Private Const TriggerStartIndex As String = "DgTriggerStartIndex"
    Private Const TriggerStopIndex As String = "DgTriggerStopIndex"

    Protected MustOverride Function CreateValueOfWave(waveData As WaveData, unit As AtomUnit) As ValueOfWave

    Public Sub New(currentMeasurement As SingleMeasurement)
        MyBase.New(currentMeasurement)
    End Sub

    Public Sub UpdateWaveResults(rawWaveData As IDictionary(Of String, MeasurementRawResult), rawWaves As IDictionary(Of String, MeasurementRawResult))
        If rawWaveData Is Nothing Then
            Throw New ArgumentNullException(NameOf(rawWaveData))
        End If
        If rawWaves Is Nothing Then
            Throw New ArgumentNullException(NameOf(rawWaves))
        End If
        ' Waves with an empty metadata dictionary cannot be timed, so none of them is processed.
        ' When both dictionaries are empty, control falls to the loop, which does nothing.
        If rawWaveData.Count = 0 AndAlso rawWaves.Count > 0 Then
            Manipulator.SetHealth(MeasurementHealth.Error)
            SetErrorMessage(DeviceStrings.MeasurementErrorWaveMetaDataMissing)
        Else
            For Each waveInformation In rawWaves
                AddSingleWave(waveInformation, rawWaveData)
            Next
        End If
        ' This runs after either branch. An Error set above stays as it is; only UnknownError
        ' turns into Ok.
        If Measurement.MeasurementHealth = MeasurementHealth.UnknownError Then
            Manipulator.SetHealth(MeasurementHealth.Ok)
        End If
    End Sub

    Private Sub AddSingleWave(rawWave As KeyValuePair(Of String, MeasurementRawResult), rawWaveData As IDictionary(Of String, MeasurementRawResult))
        Dim itemAndSensor = GetItemTypeAndSensorType(rawWave)
        ' A key that doesn't translate is skipped without writing any item, because the lookup has
        ' already logged it.
        If itemAndSensor Is Nothing Then
            Exit Sub
        End If

        Dim unit = itemAndSensor.Item1.Unit

        ' Scaling changes the raw result's array in place before CreateValue wraps that same
        ' array, so the stored wave gets the scaled samples. Running it twice on one raw result
        ' would scale twice.
        CorrectWaveIfNeeded(itemAndSensor, rawWave.Value)
        Dim value As ValueBase = CreateValue(rawWave.Value.Result, rawWaveData, unit)
        SetMeasurementItem(itemAndSensor, value)

        ' Interval items are added only for a valid wave, which also ensures that GetDuration
        ' finds all three metadata keys.
        If Not TypeOf value Is ValueEmpty Then
            Dim duration = GetDuration(rawWaveData)

            AddWaveVisualizationItems(duration)
        End If
    End Sub

    Private Sub CorrectWaveIfNeeded(itemAndSensor As Tuple(Of TypeAndUnit, SensorType), rawWave As MeasurementRawResult)
        ' This is Nothing when the result is not a Single array; the scale helpers then do
        ' nothing, and CreateValue later returns ValueEmpty.
        Dim rawWaveArray As Single() = TryCast(rawWave.Result, Single())

        ' KV waves are multiplied by 1000, while dose-rate and dose-area-product-rate waves are
        ' divided by 1000. All other wave types keep their samples.
        If itemAndSensor.Item1.ItemType.Id = ItemTypes.KVWave.Id Then
            ScaleDownWaveSamples(rawWaveArray)
        ElseIf itemAndSensor.Item1.ItemType.Id = ItemTypes.DoseRateWave.Id Then
            ScaleUpWaveSamples(rawWaveArray)
        ElseIf itemAndSensor.Item1.ItemType.Id = ItemTypes.DoseAreaProductRateWave.Id Then
            ScaleUpWaveSamples(rawWaveArray)
        End If
    End Sub

    ' The calibrated value is already the mA Value, so for the display of the wave the sample values must be devided by 1000.
    Private Sub ScaleUpWaveSamples(ByRef samples As Single())
        ' Division in place, for example 2500 becomes 2.5.
        If samples IsNot Nothing Then
            For index = 0 To samples.Length - 1
                samples(index) /= 1000.0F
            Next
        End If
    End Sub

    Private Sub ScaleDownWaveSamples(ByRef samples As Single())
        ' Multiplication in place, for example 0.12 becomes 120.
        If samples IsNot Nothing Then
            For index = 0 To samples.Length - 1
                samples(index) *= 1000.0F
            Next
        End If
    End Sub

    ''' <summary>
    ''' The pre-signal interval runs from minus infinity to time 0, the trigger start. The
    ''' post-signal interval runs from the main duration to plus infinity, so a duration of 0.2
    ''' gives 0.2 to +∞ seconds.
    ''' </summary>
    Private Sub AddWaveVisualizationItems(mainSignalDuration As Double)
        Dim itemAndUnit = New TypeAndUnit(ItemTypes.PreMainSignalInterval, StandardUnits.Second)
        Dim itemAndSensor = New Tuple(Of TypeAndUnit, SensorType)(itemAndUnit, Sensors.Digitizer)
        Dim preMainSignalIntervalData = New TimeIntervalData(Double.NegativeInfinity, 0)
        Dim preMainSignalInterval = New ValueOfTimeInterval(preMainSignalIntervalData, SignificantDigits.Four, StandardUnits.Second)
        SetMeasurementItem(itemAndSensor, preMainSignalInterval)

        itemAndUnit = New TypeAndUnit(ItemTypes.PostMainSignalInterval, StandardUnits.Second)
        itemAndSensor = New Tuple(Of TypeAndUnit, SensorType)(itemAndUnit, Sensors.Digitizer)
        Dim postMainSignalIntervalData = New TimeIntervalData(mainSignalDuration, Double.PositiveInfinity)
        Dim postMainSignalInterval = New ValueOfTimeInterval(postMainSignalIntervalData, SignificantDigits.Four, StandardUnits.Second)
        SetMeasurementItem(itemAndSensor, postMainSignalInterval)
    End Sub

    Private Function GetDuration(rawWaveData As IDictionary(Of String, MeasurementRawResult)) As Double
        ' Example: start 100, stop 300 and 1000 samples per second give (300 − 100) × 0.001 = 0.2
        ' s.
        Dim triggerStart = CInt(rawWaveData(TriggerStartIndex).Result)
        Dim triggerStop = CInt(rawWaveData(TriggerStopIndex).Result)
        Dim sampleRate = CDbl(rawWaveData(SamplesPerSecond).Result)
        Dim sampleInterval = 1.0 / sampleRate

        Return (triggerStop - triggerStart) * sampleInterval
    End Function

    Private Sub SetMeasurementItem(itemAndSensor As Tuple(Of TypeAndUnit, SensorType), value As ValueBase)
        Dim itemType = itemAndSensor.Item1.ItemType
        Dim sensor = itemAndSensor.Item2
        Manipulator.GetOrCreateItemWithValue(itemType, sensor, DeviceType, value)
    End Sub

    Private Function CreateValue(waveArray As Object, waveMetaData As IDictionary(Of String, MeasurementRawResult), unit As AtomUnit) As ValueBase
        Dim resultData As Single() = TryCast(waveArray, Single())

        If Not WaveAndMetaDataAreValid(resultData, waveMetaData) Then
            Return New ValueEmpty()
        End If
        ' This is reached only when the rate is nonzero, so CreateWaveData never divides by zero.
        Dim waveData = CreateWaveData(resultData, waveMetaData)

        Return CreateValueOfWave(waveData, unit)
    End Function

    Private Shared Function CreateWaveData(rawWave As Single(), waveMetaData As IDictionary(Of String, MeasurementRawResult)) As WaveData
        Dim sampleRate = CDbl(waveMetaData(SamplesPerSecond).Result)
        Dim sampleInterval = 1.0 / sampleRate

        Dim triggerStartSample = CDbl(waveMetaData(TriggerStartIndex).Result)
        ' Time zero is placed at the trigger start. With start index 100 and 1000 samples per
        ' second, the first sample sits at −0.1 s.
        Dim triggerStartTime = -1.0 * triggerStartSample * sampleInterval

        Return New WaveData(rawWave, triggerStartTime, sampleInterval)
    End Function

    Private Shared Function WaveAndMetaDataAreValid(rawWave As IEnumerable, waveMetaData As IDictionary(Of String, MeasurementRawResult)) As Boolean
        If rawWave Is Nothing Then
            Log.Log(LogLevel.Error, "Type of wave is wrong.")
            Return False
        End If
        ' OrElse short-circuits, so the indexer runs only after ContainsKey succeeds. IsNumeric
        ' also accepts numeric strings, which CDbl and CInt later convert.
        If Not waveMetaData.ContainsKey(SamplesPerSecond) OrElse Not IsNumeric(waveMetaData(SamplesPerSecond).Result) Then
            Log.Log(LogLevel.Error, "No 'Samples per Second' in MetaData.")
            Return False
        ElseIf CDbl(waveMetaData(SamplesPerSecond).Result) = 0.0 Then
            Log.Log(LogLevel.Error, "'Samples per Second' is Zero.")
            Return False
        End If
        If Not waveMetaData.ContainsKey(TriggerStartIndex) OrElse Not IsNumeric(waveMetaData(TriggerStartIndex).Result) Then
            Log.Log(LogLevel.Error, "No 'Trigger Start Index' in MetaData.")
            Return False
        End If
        If Not waveMetaData.ContainsKey(TriggerStopIndex) OrElse Not IsNumeric(waveMetaData(TriggerStopIndex).Result) Then
            Log.Log(LogLevel.Error, "No 'Trigger Stop Index' in MetaData.")
            Return False
        End If
        Return True
    End Function
End Class
