Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The integral of the wave (first input) divided by a number (second input, e.g. the total
    ''' dose): how much of the base number the wave holds.
    ''' </summary>
    Public Class RatioFromIntegralPerBaseNumberAlgorithm
        Implements IAlgorithmBase

        Private ReadOnly _integral As WaveIntegralAlgorithm

        Public Sub New(integral As WaveIntegralAlgorithm)
            _integral = integral
        End Sub

        Public Function Calculate(inputs As AlgorithmInputs) As ValueBase Implements IAlgorithmBase.Calculate
            If inputs Is Nothing OrElse inputs.Values.Count < 2 Then Return Nothing
            Dim integral = TryCast(_integral.CalculateForWave(inputs.Values(0)), ValueOfDouble)
            Dim baseNumber = TryCast(inputs.Values(1), ValueOfDouble)
            If integral Is Nothing OrElse baseNumber Is Nothing Then Return Nothing
            Return DoseRatioAlgorithm.Ratio(integral.Data, integral.Unit, baseNumber.Data, baseNumber.Unit, Nothing, integral.SignificantDigits)
        End Function

    End Class

End Namespace
