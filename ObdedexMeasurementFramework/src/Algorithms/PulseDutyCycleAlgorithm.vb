Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The share of the pulse period the pulse lasts: mean pulse width over pulse period.
    ''' </summary>
    Public Class PulseDutyCycleAlgorithm
        Implements IAlgorithmBase

        Private ReadOnly _width As PulseAverageWidthAlgorithm
        Private ReadOnly _period As PulsePeriodDurationAlgorithm

        Public Sub New(width As PulseAverageWidthAlgorithm, period As PulsePeriodDurationAlgorithm)
            _width = width
            _period = period
        End Sub

        Public Function Calculate(inputs As AlgorithmInputs) As ValueBase Implements IAlgorithmBase.Calculate
            ' Both parts run their own pulse detection on the same inputs, so either may be
            ' Nothing on its own; a result that is not a double also becomes Nothing through
            ' TryCast.
            Dim width = TryCast(_width.Calculate(inputs), ValueOfDouble)
            Dim period = TryCast(_period.Calculate(inputs), ValueOfDouble)
            ' A period of zero or less is rejected before dividing. Example: width 0.002 s over
            ' period 0.01 s gives 0.2, a unitless share.
            If width Is Nothing OrElse period Is Nothing OrElse period.Data <= 0 Then Return Nothing
            Return New ValueOfDouble(width.Data / period.Data, SignificantDigits.Four, StandardUnits.Empty)
        End Function

    End Class

End Namespace
