Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The highest sample of a wave, in the unit of the wave.
    ''' </summary>
    Public Class WaveMaxValueAlgorithm
        Inherits WaveAlgorithmBase

        Friend Overrides Function Calculate(wave As WaveSamples) As ValueBase
            Return New ValueOfDouble(wave.Samples.Max(), wave.SignificantDigits, wave.Unit)
        End Function

    End Class

End Namespace
