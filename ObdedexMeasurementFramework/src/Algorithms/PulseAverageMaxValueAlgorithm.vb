Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The mean over the typical pulses of the evaluated wave's highest sample within each pulse,
    ''' in the unit of that wave.
    ''' </summary>
    Public Class PulseAverageMaxValueAlgorithm
        Inherits PulseAlgorithmBase

        Public Sub New(detection As PulseTypicalDetectionAlgorithm)
            MyBase.New(detection)
        End Sub

        Friend Overrides Function Calculate(inputs As AlgorithmInputs, pulses As IList(Of Pulse)) As ValueBase
            Dim wave = PulseDetectionAlgorithm.GetWave(inputs)
            If wave Is Nothing Then Return Nothing
            Dim perPulse = SamplesPerPulse(wave, pulses)
            If perPulse.Count = 0 Then Return Nothing
            Return New ValueOfDouble(perPulse.Average(Function(samples) samples.Max()), wave.SignificantDigits, wave.Unit)
        End Function

    End Class

End Namespace
