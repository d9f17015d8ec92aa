Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' Finds every pulse on the trigger wave: each run of samples above the background threshold,
    ''' within the main signal interval where the inputs hold one. The inputs are those of
    ''' TriggerWaveAndDoubleAlgorithmInputFactory: wave, threshold, interval, trigger wave.
    ''' Its own result is the number of pulses.
    ''' </summary>
    Public Class PulseDetectionAlgorithm
        Implements IAlgorithmBase

        Friend Const WaveInput As Integer = 0
        Friend Const ThresholdInput As Integer = 1
        Friend Const IntervalInput As Integer = 2
        Friend Const TriggerWaveInput As Integer = 3

        ''' <summary>
        ''' The pulses, in time order; Nothing where the trigger wave or the threshold is missing.
        ''' </summary>
        Public Overridable Function DetectPulses(inputs As AlgorithmInputs) As IList(Of Pulse)
            Dim threshold = GetThreshold(inputs)
            If threshold Is Nothing Then Return Nothing
            Return DetectPulses(inputs, threshold.Value)
        End Function

        ''' <summary>
        ''' The pulses above the given level.
        ''' </summary>
        Protected Function DetectPulses(inputs As AlgorithmInputs, level As Double) As IList(Of Pulse)
            Dim trigger = GetTriggerWave(inputs)
            If trigger Is Nothing Then Return Nothing

            Dim fromTime = Double.NegativeInfinity
            Dim toTime = Double.PositiveInfinity
            Dim interval = TryCast(GetInput(inputs, IntervalInput), ValueOfTimeInterval)
            If interval IsNot Nothing AndAlso interval.Data IsNot Nothing Then
                fromTime = interval.Data.StartTime
                toTime = interval.Data.EndTime
            End If

            Dim pulses As New List(Of Pulse)
            Dim start = -1
            Dim peak = Double.MinValue
            Dim s = trigger.Samples
            For i = 0 To s.Length
                Dim t = If(i < s.Length, trigger.TimeOf(i), Double.NaN)
                Dim isAbove = i < s.Length AndAlso s(i) > level AndAlso t >= fromTime AndAlso t <= toTime
                If isAbove Then
                    If start < 0 Then
                        start = i
                        peak = Double.MinValue
                    End If
                    peak = Math.Max(peak, s(i))
                ElseIf start >= 0 Then
                    pulses.Add(New Pulse(start, i - 1, trigger.TimeOf(start), trigger.TimeOf(i - 1), peak))
                    start = -1
                End If
            Next
            Return pulses
        End Function

        Public Function Calculate(inputs As AlgorithmInputs) As ValueBase Implements IAlgorithmBase.Calculate
            Dim pulses = DetectPulses(inputs)
            If pulses Is Nothing Then Return Nothing
            Return New ValueOfInteger(pulses.Count)
        End Function

        Friend Shared Function GetInput(inputs As AlgorithmInputs, index As Integer) As ValueBase
            If inputs Is Nothing OrElse inputs.Values.Count <= index Then Return Nothing
            Return inputs.Values(index)
        End Function

        Friend Shared Function GetTriggerWave(inputs As AlgorithmInputs) As WaveSamples
            Return WaveSamples.FromValue(GetInput(inputs, TriggerWaveInput))
        End Function

        Friend Shared Function GetWave(inputs As AlgorithmInputs) As WaveSamples
            Return WaveSamples.FromValue(GetInput(inputs, WaveInput))
        End Function

        Friend Shared Function GetThreshold(inputs As AlgorithmInputs) As Double?
            Dim threshold = TryCast(GetInput(inputs, ThresholdInput), ValueOfDouble)
            If threshold Is Nothing Then Return Nothing
            Return threshold.Data
        End Function

    End Class

End Namespace
