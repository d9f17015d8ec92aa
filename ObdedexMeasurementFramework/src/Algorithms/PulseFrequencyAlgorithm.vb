Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The pulse rate in hertz: one over the pulse period.
    ''' </summary>
    Public Class PulseFrequencyAlgorithm
        Implements IAlgorithmBase

        Private ReadOnly _period As PulsePeriodDurationAlgorithm

        Public Sub New(period As PulsePeriodDurationAlgorithm)
            _period = period
        End Sub

        Public Function Calculate(inputs As AlgorithmInputs) As ValueBase Implements IAlgorithmBase.Calculate
            ' The period comes from the typical pulses and needs at least two of them, so fewer
            ' pulses give no frequency.
            Dim period = TryCast(_period.Calculate(inputs), ValueOfDouble)
            If period Is Nothing OrElse period.Data <= 0 Then Return Nothing
            ' A period of 0.02 s gives 1 / 0.02 = 50 Hz; a period of zero or less was rejected
            ' above so this never divides by it.
            Return New ValueOfDouble(1 / period.Data, SignificantDigits.Four, StandardUnits.Hertz)
        End Function

    End Class

End Namespace
