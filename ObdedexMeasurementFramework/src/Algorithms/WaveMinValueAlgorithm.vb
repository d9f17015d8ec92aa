Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The lowest sample of a wave, in the unit of the wave.
    ''' </summary>
    Public Class WaveMinValueAlgorithm
        Inherits WaveAlgorithmBase

        Friend Overrides Function Calculate(wave As WaveSamples) As ValueBase
            Return New ValueOfDouble(wave.Samples.Min(), wave.SignificantDigits, wave.Unit)
        End Function

    End Class

End Namespace
