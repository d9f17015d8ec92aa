Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The integral of a wave divided by the wave's duration (number of samples times the sample
    ''' interval): the mean rate, in the unit of the wave.
    ''' </summary>
    Public Class WaveRateAlgorithm
        Inherits WaveAlgorithmBase

        Private ReadOnly _integral As WaveIntegralAlgorithm

        Public Sub New(integral As WaveIntegralAlgorithm)
            _integral = integral
        End Sub

        Friend Overrides Function Calculate(wave As WaveSamples) As ValueBase
            Dim integral = TryCast(_integral.Calculate(wave), ValueOfDouble)
            Dim duration = wave.Samples.Length * wave.SampleInterval
            If integral Is Nothing OrElse duration <= 0 Then Return Nothing
            Return New ValueOfDouble(integral.Data / duration, wave.SignificantDigits, wave.Unit)
        End Function

    End Class

End Namespace
