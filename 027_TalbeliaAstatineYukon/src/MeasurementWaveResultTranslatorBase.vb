' Converts raw digitizer wave samples and their metadata into wave values and time-interval items
' on the current measurement. UpdateWaveResults checks the two dictionaries, then passes each raw
' wave to AddSingleWave. AddSingleWave rescales samples for some item types, validates the
' metadata, builds a WaveData whose start time is taken from the trigger index and sample offset,
' and stores the value. For each non-empty wave it also stores pre-pulse, pre-main and post-main
' intervals derived from the trigger indices and the sample rate. Subclasses supply only
' CreateValueOfWave, which wraps the built WaveData in a concrete value.
Imports Obdedex.LogWrapper
Imports Obdedex.LogWrapper.Base
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Astatine.Yukon.My.Resources
Imports System.Collections.Generic

''' <summary>
''' Translates wave related raw results to measurement results.
''' </summary>
Public MustInherit Class MeasurementWaveResultTranslatorBase
    Inherits MeasurementResultTranslatorBase

    ''' <summary>
    ''' The metadata keys carry the "Dg" prefix, which SensorDictionary maps to the digitizer
    ''' sensor. The rate is read as samples per second and inverted into a per-sample duration in
    ''' seconds.
    ''' </summary>
    Private Const SamplesPerSecond As String = "DgSamplesPerSecond"
    Private Const TriggerStartIndex As String = "DgTriggerStartIndex"
    Private Const TriggerStopIndex As String = "DgTriggerStopIndex"
    ''' <summary>
    ''' This key is optional, and every reader treats a missing offset as 0.
    ''' </summary>
    Private Const SampleCountOffset As String = "DgSampleCountOffset"

    ''' <summary>
    ''' Creates a new instance of the <see cref="MeasurementWaveResultTranslatorBase" /> class.
    ''' </summary>
    ''' <param name="currentMeasurement">Current measurement object.</param>
    Public Sub New(currentMeasurement As SingleMeasurement)
        MyBase.New(currentMeasurement)
    End Sub

    ''' <summary>
    ''' Creates a <see cref="ValueOfWave" /> instance.
    ''' </summary>
    ''' <param name="waveData">Current wave data.</param>
    ''' <param name="unit">Unit of measurement.</param>
    ''' <returns>Created <see cref="ValueOfWave" /> instance.</returns>
    Protected MustOverride Function CreateValueOfWave(waveData As WaveData, unit As AtomUnit) As ValueOfWave

    ''' <summary>
    ''' Updates measurement with wave results.
    ''' </summary>
    ''' <param name="rawWaveData">Collection of <see cref="MeasurementRawResult" /> containing meta data.</param>
    ''' <param name="rawWaves">Collection of <see cref="MeasurementRawResult" /> containing wave data.</param>
    ''' <exception cref="ArgumentNullException">If <paramref name="rawWaveData" /> is nothing.</exception>
    ''' <exception cref="ArgumentNullException">If <paramref name="rawWaves" /> is nothing.</exception>
    Public Sub UpdateWaveResults(rawWaveData As IDictionary(Of String, MeasurementRawResult), rawWaves As IDictionary(Of String, MeasurementRawResult))
        If rawWaveData Is Nothing Then Throw New ArgumentNullException(NameOf(rawWaveData))
        If rawWaves Is Nothing Then Throw New ArgumentNullException(NameOf(rawWaves))

        ' Waves without any metadata cannot be timed, so the measurement is marked as an error and
        ' no wave is added. When both dictionaries are empty, nothing is added either.
        If rawWaveData.Count = 0 AndAlso rawWaves.Count > 0 Then
            ' We have wave data, but no wave meta data. Something has got wrong.
            Manipulator.SetHealth(MeasurementHealth.Error)
            SetErrorMessage(DeviceStrings.MeasurementErrorWaveMetaDataMissing, 0)
        Else
            For Each rawWave As KeyValuePair(Of String, MeasurementRawResult) In rawWaves
                AddSingleWave(rawWave, rawWaveData)
            Next
        End If

        ' Only an Unknown health is replaced, and any other health already on the measurement is
        ' kept. If the health was Unknown, empty input still ends as Success.
        If Measurement.MeasurementHealth = MeasurementHealth.Unknown Then
            ' Waves received, but no valid values for the measurement health found in raw results. We assume success.
            Manipulator.SetHealth(MeasurementHealth.Success)
        End If
    End Sub

    Private Sub AddSingleWave(rawWave As KeyValuePair(Of String, MeasurementRawResult), rawWaveData As IDictionary(Of String, MeasurementRawResult))
        ' When no item type and sensor pair comes back, the wave is skipped entirely.
        Dim itemAndSensor As Tuple(Of TypeAndUnit, SensorType) = GetItemTypeAndSensorType(rawWave)
        If itemAndSensor IsNot Nothing Then
            Dim unit As AtomUnit = itemAndSensor.Item1.Unit
            ' The correction must run before CreateValue. It rescales the Single array held in
            ' rawWave.Value.Result in place, so the WaveData built next sees the corrected
            ' samples.
            CorrectWaveIfNeeded(itemAndSensor, rawWave.Value)
            Dim value As ValueBase = CreateValue(rawWave.Value.Result, rawWaveData, unit)
            SetMeasurementItem(itemAndSensor, value)

            ' When validation fails, CreateValue returns ValueEmpty and no intervals are added. A
            ' wave value therefore means the rate and both trigger indices were found numeric, and
            ' the interval helpers rely on this when they index the metadata directly.
            If TypeOf value IsNot ValueEmpty Then
                Dim mainSignalDuration As Double = GetMainSignalDuration(rawWaveData)
                Dim prePulseSignalDuration As Double = GetPrePulseSignalDuration()

                AddWaveVisualizationItems(mainSignalDuration, prePulseSignalDuration, rawWaveData)
            End If
        End If
    End Sub

    Private Sub CorrectWaveIfNeeded(itemAndSensor As Tuple(Of TypeAndUnit, SensorType), rawWave As MeasurementRawResult)
        ' Dynalyzer waves are stored unscaled. For other sensors, TryCast leaves Nothing when
        ' Result is not a Single array, and the scaling helpers then return without change.
        If itemAndSensor.Item2.Id = Sensors.Dynalyzer.Id Then Return

        Dim rawWaveData = TryCast(rawWave.Result, Single())

        ' kV waves are multiplied by 1000, and the three rate types below are divided by 1000. Any
        ' other item type passes through unchanged.
        If itemAndSensor.Item1.ItemType.Id = ItemTypes.KVWave.Id Then
            ' Item is of type kV
            ScaleDownWaveSamples(rawWaveData)

        ElseIf itemAndSensor.Item1.ItemType.Id = ItemTypes.DoseRateWave.Id Then
            ' Item is of type Gy/min
            ScaleUpWaveSamples(rawWaveData)

        ElseIf itemAndSensor.Item1.ItemType.Id = ItemTypes.DoseAreaProductRateWave.Id Then
            ' Item is of type Gy*cm²/min
            ScaleUpWaveSamples(rawWaveData)

        ElseIf itemAndSensor.Item1.ItemType.Id = ItemTypes.DoseLengthProductRateWave.Id Then
            ' Item is of type Gy*cm/min
            ScaleUpWaveSamples(rawWaveData)

        End If
    End Sub

    ''' <summary>
    ''' Divides every sample by 1000 in place, so a sample of 2500 becomes 2.5.
    ''' </summary>
    Private Shared Sub ScaleUpWaveSamples(ByRef samples As Single())
        If samples Is Nothing Then Return

        For i As Integer = 0 To samples.Length - 1
            samples(i) /= 1000
        Next
    End Sub

    ''' <summary>
    ''' Multiplies every sample by 1000 in place, so 0.5 becomes 500.
    ''' </summary>
    Private Shared Sub ScaleDownWaveSamples(ByRef samples As Single())
        If samples Is Nothing Then Return

        For i As Integer = 0 To samples.Length - 1
            samples(i) *= 1000
        Next
    End Sub

    ''' <summary>
    ''' All three interval items are stored on the digitizer sensor, in seconds, with four
    ''' significant digits.
    ''' </summary>
    Private Sub AddWaveVisualizationItems(mainSignalDuration As Double, prePulseSignalDuration As Double, waveMetaData As IDictionary(Of String, MeasurementRawResult))
        Dim preTimeType As New TypeAndUnit(ItemTypes.PrePulseTimeInterval, StandardUnits.Second)
        Dim preTimeItemAndSensor As New Tuple(Of TypeAndUnit, SensorType)(preTimeType, Sensors.Digitizer)
        ' The pre-pulse interval starts at 0 and spans the pre-pulse duration already on the
        ' measurement, or 0 when there is none.
        Dim preTimeData As New TimeIntervalData(0, prePulseSignalDuration)
        Dim preTimeValue As New ValueOfTimeInterval(preTimeData, SignificantDigits.Four, StandardUnits.Second)
        SetMeasurementItem(preTimeItemAndSensor, preTimeValue)

        Dim startAt As Double = 0
        Dim sampleDuration As Double = 1 / CDbl(waveMetaData(SamplesPerSecond).Result)
        Dim sampleCountOffset As Integer = GetSampleCountOffset(waveMetaData)
        Dim startTriggerIndex As Integer = CInt(waveMetaData(TriggerStartIndex).Result)
        ' startAt stays 0 unless the offset exceeds the trigger start, in which case it becomes
        ' the positive gap. For example, offset 150 and trigger 100 at 1000 samples per second
        ' give 0.05 s.
        If sampleCountOffset > startTriggerIndex Then
            startAt = CalculateStartTime(startTriggerIndex, sampleCountOffset, sampleDuration)
        End If

        Dim preType As New TypeAndUnit(ItemTypes.PreMainSignalInterval, StandardUnits.Second)
        Dim preItemAndSensor As New Tuple(Of TypeAndUnit, SensorType)(preType, Sensors.Digitizer)
        Dim preData As New TimeIntervalData(Double.NegativeInfinity, startAt)
        Dim preValue As New ValueOfTimeInterval(preData, SignificantDigits.Four, StandardUnits.Second)
        SetMeasurementItem(preItemAndSensor, preValue)

        Dim postType As New TypeAndUnit(ItemTypes.PostMainSignalInterval, StandardUnits.Second)
        Dim postItemAndSensor As New Tuple(Of TypeAndUnit, SensorType)(postType, Sensors.Digitizer)
        ' The post-main interval runs from startAt plus the main duration onward. With startAt
        ' 0.05 s and a 0.2 s duration, it starts at 0.25 s.
        Dim postData As New TimeIntervalData(startAt + mainSignalDuration, Double.PositiveInfinity)
        Dim postValue As New ValueOfTimeInterval(postData, SignificantDigits.Four, StandardUnits.Second)
        SetMeasurementItem(postItemAndSensor, postValue)
    End Sub

    ''' <summary>
    ''' Both trigger indices are shifted back by the sample offset and clamped at 0, then their gap
    ''' is converted to seconds. Start 100, stop 600 and offset 50 at 10000 samples per second give
    ''' (550 − 50) × 0.0001 = 0.05 s. A stop before the start yields 0 rather than a negative span.
    ''' </summary>
    Private Function GetMainSignalDuration(rawWaveData As IDictionary(Of String, MeasurementRawResult)) As Double
        Dim triggerStartIndex As Integer = CInt(rawWaveData(MeasurementWaveResultTranslatorBase.TriggerStartIndex).Result)
        Dim triggerStopIndex As Integer = CInt(rawWaveData(MeasurementWaveResultTranslatorBase.TriggerStopIndex).Result)
        Dim sampleDuration As Double = 1 / CDbl(rawWaveData(SamplesPerSecond).Result)
        Dim sampleCountOffset As Integer = If(rawWaveData.ContainsKey(MeasurementWaveResultTranslatorBase.SampleCountOffset), CInt(rawWaveData(MeasurementWaveResultTranslatorBase.SampleCountOffset).Result), 0)

        triggerStartIndex = Math.Max(0, triggerStartIndex - sampleCountOffset)
        triggerStopIndex = Math.Max(0, triggerStopIndex - sampleCountOffset)
        Dim wavedur As Double = (triggerStopIndex - triggerStartIndex) * sampleDuration
        If wavedur < 0 Then wavedur = 0
        Return wavedur
    End Function

    ''' <summary>
    ''' Reads the first PrePulseDuration item already on the measurement, so it depends on that item
    ''' being added before the waves. It returns 0 when the item is missing or its result is not a
    ''' ValueOfDouble.
    ''' </summary>
    Private Function GetPrePulseSignalDuration() As Double
        Dim prePulseItem = Measurement.MeasurementItemCollection.Items(ItemTypes.PrePulseDuration).FirstOrDefault

        If prePulseItem Is Nothing Then
            Return 0.00
        End If

        Dim prePulseValue = TryCast(prePulseItem.Result, ValueOfDouble)
        Dim prePulseDuration As Double = 0.0

        If prePulseValue IsNot Nothing Then
            prePulseDuration = prePulseValue.Data
        End If

        Return prePulseDuration
    End Function

    ''' <summary>
    ''' Passes the item type, the sensor and the translator's DeviceType to the manipulator; the
    ''' unit inside the TypeAndUnit is not used here.
    ''' </summary>
    Private Sub SetMeasurementItem(itemAndSensor As Tuple(Of TypeAndUnit, SensorType), value As ValueBase)
        Dim itemType = itemAndSensor.Item1.ItemType
        Dim sensor = itemAndSensor.Item2

        Manipulator.GetOrCreateItemWithValue(itemType, sensor, DeviceType, value)
    End Sub

    ''' <summary>
    ''' Creates a <see cref="ValueBase" /> instance based on wave array and its meta data.
    ''' </summary>
    ''' <param name="waveArray">Wave array.</param>
    ''' <param name="waveMetaData">Collection of <see cref="MeasurementRawResult" /> containing wave meta data.</param>
    ''' <param name="unit">Unit of value.</param>
    ''' <returns>Created <see cref="ValueBase" /> instance or an empty value if an error occured.</returns>
    Private Function CreateValue(waveArray As Object, waveMetaData As IDictionary(Of String, MeasurementRawResult), unit As AtomUnit) As ValueBase
        ' TryCast yields Nothing for anything other than a Single array, and validation reports
        ' this as a wrong wave type.
        Dim rawWave = TryCast(waveArray, Single())

        If Not WaveAndMetaDataAreValid(rawWave, waveMetaData) Then
            Return New ValueEmpty
        Else
            Dim waveData = CreateWaveData(rawWave, waveMetaData)
            Return CreateValueOfWave(waveData, unit)
        End If

    End Function

    ''' <summary>
    ''' Callers must validate first, because the rate and trigger start are read without checks.
    ''' </summary>
    Private Shared Function CreateWaveData(rawWave() As Single, waveMetaData As IDictionary(Of String, MeasurementRawResult)) As WaveData
        Dim sampleInterval As Double = 1.0 / CDbl(waveMetaData(SamplesPerSecond).Result)
        Dim sampleCountOffset As Integer = GetSampleCountOffset(waveMetaData)

        Dim startTime As Double = CalculateStartTime(CInt(waveMetaData(TriggerStartIndex).Result), sampleCountOffset, sampleInterval)
        Return New WaveData(rawWave, startTime, sampleInterval)
    End Function

    Private Shared Function GetSampleCountOffset(waveMetaData As IDictionary(Of String, MeasurementRawResult)) As Integer
        Return If(Not waveMetaData.ContainsKey(SampleCountOffset), 0, CInt(waveMetaData(SampleCountOffset).Result))
    End Function

    ''' <summary>
    ''' Both branches equal (sampleOffset − startTriggerIndex) × sampleInterval, which puts the
    ''' sample at index startTriggerIndex − sampleOffset at time 0. For example, trigger 200, offset
    ''' 50 and interval 0.001 give −0.15 s for the first sample.
    ''' </summary>
    Private Shared Function CalculateStartTime(startTriggerIndex As Integer, sampleOffset As Integer, sampleInterval As Double) As Double
        If sampleOffset > startTriggerIndex Then
            Return (sampleOffset - startTriggerIndex) * sampleInterval
        Else
            Return -1 * (startTriggerIndex - sampleOffset) * sampleInterval
        End If

    End Function

    ''' <summary>
    ''' Checks run in order and stop at the first failure, logging a warning and returning False.
    ''' IsNumeric guards each later CDbl and CInt, and a zero rate is rejected because the sample
    ''' interval is its reciprocal. The offset key is not checked here.
    ''' </summary>
    Private Shared Function WaveAndMetaDataAreValid(rawWave As IEnumerable, waveMetaData As IDictionary(Of String, MeasurementRawResult)) As Boolean

        If rawWave Is Nothing Then
            Log.Log(LogLevel.Warning, "Type of wave is wrong.")
            Return False
        ElseIf Not waveMetaData.ContainsKey(SamplesPerSecond) OrElse Not IsNumeric(waveMetaData(SamplesPerSecond).Result) Then
            Log.Log(LogLevel.Warning, "No 'Samples per Second' in MetaData.")
            Return False
        ElseIf CDbl(waveMetaData(SamplesPerSecond).Result) = 0 Then
            Log.Log(LogLevel.Warning, "'Samples per Second' is Zero.")
            Return False
        ElseIf Not waveMetaData.ContainsKey(TriggerStartIndex) OrElse Not IsNumeric(waveMetaData(TriggerStartIndex).Result) Then
            Log.Log(LogLevel.Warning, "No 'Trigger Start Index' in MetaData.")
            Return False
        ElseIf Not waveMetaData.ContainsKey(TriggerStopIndex) OrElse Not IsNumeric(waveMetaData(TriggerStopIndex).Result) Then
            Log.Log(LogLevel.Warning, "No 'Trigger Stop Index' in MetaData.")
            Return False
        End If

        Return True
    End Function

End Class
