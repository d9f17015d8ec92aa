Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' An algorithm over the first input value, a wave. Without a wave there is no result.
    ''' </summary>
    Public MustInherit Class WaveAlgorithmBase
        Implements IAlgorithmBase

        Public Function Calculate(inputs As AlgorithmInputs) As ValueBase Implements IAlgorithmBase.Calculate
            If inputs Is Nothing OrElse inputs.Values.Count = 0 Then Return Nothing
            Return CalculateForWave(inputs.Values(0))
        End Function

        ''' <summary>
        ''' The result for one wave value, or Nothing where it is no wave.
        ''' </summary>
        Public Function CalculateForWave(wave As ValueBase) As ValueBase
            Dim samples = WaveSamples.FromValue(wave)
            If samples Is Nothing Then Return Nothing
            Return Calculate(samples)
        End Function

        Friend MustOverride Function Calculate(wave As WaveSamples) As ValueBase

    End Class

End Namespace
