Namespace Algorithms

    ''' <summary>
    ''' The mean of the samples of a wave that are not zero (a kV or mA wave is zero outside the
    ''' exposure). A wave of zeros gives no result.
    ''' </summary>
    Public Class WaveAverageWithoutZeroAlgorithm
        Inherits WaveAverageAlgorithm

        Friend Overrides Function SelectSamples(samples As IEnumerable(Of Double)) As IEnumerable(Of Double)
            Return samples.Where(Function(s) s <> 0)
        End Function

    End Class

End Namespace
