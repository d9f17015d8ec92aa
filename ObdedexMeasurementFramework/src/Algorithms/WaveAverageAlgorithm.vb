Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The mean of the samples of a wave, in the unit of the wave.
    ''' </summary>
    Public Class WaveAverageAlgorithm
        Inherits WaveAlgorithmBase

        ''' <summary>
        ''' The samples the mean is taken over: all of them here.
        ''' </summary>
        Friend Overridable Function SelectSamples(samples As IEnumerable(Of Double)) As IEnumerable(Of Double)
            Return samples
        End Function

        Friend Overrides Function Calculate(wave As WaveSamples) As ValueBase
            Dim selected = SelectSamples(wave.Samples).ToList()
            If selected.Count = 0 Then Return Nothing
            Return New ValueOfDouble(selected.Average(), wave.SignificantDigits, wave.Unit)
        End Function

    End Class

End Namespace
