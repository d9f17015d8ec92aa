Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The number of pulses the given detection finds (0 where there is none).
    ''' </summary>
    Public Class PulseCountAlgorithm
        Implements IAlgorithmBase

        Private ReadOnly _detection As PulseDetectionAlgorithm

        Public Sub New(detection As PulseDetectionAlgorithm)
            _detection = detection
        End Sub

        Public Function Calculate(inputs As AlgorithmInputs) As ValueBase Implements IAlgorithmBase.Calculate
            Dim pulses = _detection.DetectPulses(inputs)
            ' Nothing only when the detection returns Nothing, e.g. for a missing trigger wave or
            ' threshold; an empty pulse list still yields a count of 0, whereas PulseAlgorithmBase
            ' gives no result without pulses.
            If pulses Is Nothing Then Return Nothing
            Return New ValueOfInteger(pulses.Count)
        End Function

    End Class

End Namespace
