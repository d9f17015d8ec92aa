Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' An algorithm over the typical pulses found on the trigger wave. Without pulses there is no
    ''' result.
    ''' </summary>
    Public MustInherit Class PulseAlgorithmBase
        Implements IAlgorithmBase

        Private ReadOnly _detection As PulseDetectionAlgorithm

        Protected Sub New(detection As PulseDetectionAlgorithm)
            _detection = detection
        End Sub

        Public Function Calculate(inputs As AlgorithmInputs) As ValueBase Implements IAlgorithmBase.Calculate
            Dim pulses = _detection.DetectPulses(inputs)
            If pulses Is Nothing OrElse pulses.Count = 0 Then Return Nothing
            Return Calculate(inputs, pulses)
        End Function

        Friend MustOverride Function Calculate(inputs As AlgorithmInputs, pulses As IList(Of Pulse)) As ValueBase

        ''' <summary>
        ''' For each pulse, the samples of the evaluated wave (first input) within the pulse's time;
        ''' pulses without such samples are left out.
        ''' </summary>
        Friend Shared Function SamplesPerPulse(wave As WaveSamples, pulses As IEnumerable(Of Pulse)) As List(Of List(Of Double))
            Return pulses.Select(Function(p) wave.IndicesBetween(p.StartTime, p.EndTime).Select(Function(i) wave.Samples(i)).ToList()) _
                         .Where(Function(samples) samples.Count > 0).ToList()
        End Function

    End Class

End Namespace
