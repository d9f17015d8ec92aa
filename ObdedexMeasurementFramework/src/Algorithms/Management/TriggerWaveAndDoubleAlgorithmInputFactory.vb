Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms.Management

    ''' <summary>
    ''' The inputs of the pulse algorithms: one set per wave the wave filter lets through, each with
    ''' the background threshold, the main signal interval (optional) and the trigger wave the pulses
    ''' are found on, in that order. The results belong to the output sensor where one is given,
    ''' else to the sensor of the evaluated wave.
    ''' </summary>
    Public Class TriggerWaveAndDoubleAlgorithmInputFactory
        Implements IMakeInputs

        Private ReadOnly _waveFilter As IFilterInput
        Private ReadOnly _thresholdFilter As IFilterInput
        Private ReadOnly _intervalFilter As IFilterInput
        Private ReadOnly _triggerWaveFilter As IFilterInput
        Private ReadOnly _outputSensorType As SensorType

        Public Sub New(waveFilter As IFilterInput, thresholdFilter As IFilterInput, triggerWaveFilter As IFilterInput)
            Me.New(waveFilter, thresholdFilter, Nothing, triggerWaveFilter, Nothing)
        End Sub

        Public Sub New(waveFilter As IFilterInput, thresholdFilter As IFilterInput, triggerWaveFilter As IFilterInput, outputSensorType As SensorType)
            Me.New(waveFilter, thresholdFilter, Nothing, triggerWaveFilter, outputSensorType)
        End Sub

        Public Sub New(waveFilter As IFilterInput, thresholdFilter As IFilterInput, intervalFilter As IFilterInput, triggerWaveFilter As IFilterInput)
            Me.New(waveFilter, thresholdFilter, intervalFilter, triggerWaveFilter, Nothing)
        End Sub

        Public Sub New(waveFilter As IFilterInput, thresholdFilter As IFilterInput, intervalFilter As IFilterInput, triggerWaveFilter As IFilterInput, outputSensorType As SensorType)
            _waveFilter = waveFilter
            _thresholdFilter = thresholdFilter
            _intervalFilter = intervalFilter
            _triggerWaveFilter = triggerWaveFilter
            _outputSensorType = outputSensorType
        End Sub

        Public Function MakeInputs(items As IEnumerable(Of MeasurementItem)) As IEnumerable(Of AlgorithmInputs) Implements IMakeInputs.MakeInputs
            Dim threshold = _thresholdFilter.Filter(items).FirstOrDefault(Function(i) TypeOf i.Result Is ValueOfDouble)
            Dim trigger = _triggerWaveFilter.Filter(items).FirstOrDefault(Function(i) TypeOf i.Result Is ValueOfWave)
            If threshold Is Nothing OrElse trigger Is Nothing Then Return New List(Of AlgorithmInputs)

            Dim interval As ValueBase = Nothing
            If _intervalFilter IsNot Nothing Then
                interval = _intervalFilter.Filter(items).Select(Function(i) i.Result).FirstOrDefault(Function(v) TypeOf v Is ValueOfTimeInterval)
            End If

            Return _waveFilter.Filter(items).Where(Function(i) TypeOf i.Result Is ValueOfWave) _
                              .Select(Function(wave) New AlgorithmInputs({wave.Result, threshold.Result, interval, trigger.Result}, wave, _outputSensorType)).ToList()
        End Function

    End Class

End Namespace
