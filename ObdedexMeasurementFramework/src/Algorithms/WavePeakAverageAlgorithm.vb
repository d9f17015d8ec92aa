Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The mean of the samples that reach at least the average the given algorithm takes of the
    ''' wave: the level of the peaks without the ramps and the gaps between them.
    ''' </summary>
    Public Class WavePeakAverageAlgorithm
        Inherits WaveAlgorithmBase

        Private ReadOnly _average As WaveAverageAlgorithm

        Public Sub New(average As WaveAverageAlgorithm)
            _average = average
        End Sub

        Friend Overrides Function Calculate(wave As WaveSamples) As ValueBase
            Dim average = TryCast(_average.Calculate(wave), ValueOfDouble)
            If average Is Nothing Then Return Nothing
            Dim peaks = _average.SelectSamples(wave.Samples).Where(Function(s) s >= average.Data).ToList()
            If peaks.Count = 0 Then Return Nothing
            Return New ValueOfDouble(peaks.Average(), wave.SignificantDigits, wave.Unit)
        End Function

    End Class

End Namespace
