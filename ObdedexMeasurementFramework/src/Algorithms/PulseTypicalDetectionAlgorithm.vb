Imports Obdedex.MeasurementFramework.Algorithms.Management

Namespace Algorithms

    ''' <summary>
    ''' Finds the typical pulses: those above a dynamic threshold of half the mean peak of all the
    ''' pulses the given detection finds (never below the background threshold). Spikes and small
    ''' pre-pulses fall away, and a pulse's extent is its width at half height.
    ''' </summary>
    Public Class PulseTypicalDetectionAlgorithm
        Inherits PulseDetectionAlgorithm

        Private ReadOnly _totalDetection As PulseDetectionAlgorithm

        Public Sub New(totalDetection As PulseDetectionAlgorithm)
            _totalDetection = totalDetection
        End Sub

        ''' <summary>
        ''' Half the mean peak of all pulses; Nothing where there is no pulse.
        ''' </summary>
        Public Function GetDynamicThreshold(inputs As AlgorithmInputs) As Double?
            Dim allPulses = _totalDetection.DetectPulses(inputs)
            If allPulses Is Nothing OrElse allPulses.Count = 0 Then Return Nothing
            Return allPulses.Average(Function(p) p.Peak) / 2
        End Function

        Public Overrides Function DetectPulses(inputs As AlgorithmInputs) As IList(Of Pulse)
            Dim allPulses = _totalDetection.DetectPulses(inputs)
            If allPulses Is Nothing OrElse allPulses.Count = 0 Then Return allPulses
            Dim level = Math.Max(GetThreshold(inputs).Value, GetDynamicThreshold(inputs).Value)
            Return DetectPulses(inputs, level)
        End Function

    End Class

End Namespace
