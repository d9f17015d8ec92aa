Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The integral of the first wave divided by the integral of the second. Where the inputs carry
    ''' a prefix for the denominator, the denominator is taken in that prefixed unit (0.1 A·s enters
    ''' as 100 mA·s). Integrals in one unit give a plain ratio.
    ''' </summary>
    Public Class DoseRatioAlgorithm
        Implements IAlgorithmBase

        Private ReadOnly _integral As WaveIntegralAlgorithm

        Public Sub New(integral As WaveIntegralAlgorithm)
            _integral = integral
        End Sub

        Public Function Calculate(inputs As AlgorithmInputs) As ValueBase Implements IAlgorithmBase.Calculate
            If inputs Is Nothing OrElse inputs.Values.Count < 2 Then Return Nothing
            Dim nominator = TryCast(_integral.CalculateForWave(inputs.Values(0)), ValueOfDouble)
            Dim denominator = TryCast(_integral.CalculateForWave(inputs.Values(1)), ValueOfDouble)
            If nominator Is Nothing OrElse denominator Is Nothing Then Return Nothing
            Return Ratio(nominator.Data, nominator.Unit, denominator.Data, denominator.Unit, inputs.DenominatorPrefix, nominator.SignificantDigits)
        End Function

        ''' <summary>
        ''' nominator / denominator (the denominator in the prefixed unit where a prefix is given);
        ''' Nothing where the denominator is zero.
        ''' </summary>
        Friend Shared Function Ratio(nominator As Double, nominatorUnit As AtomUnit, denominator As Double, denominatorUnit As AtomUnit, prefix As SIMetricPrefix, significantDigits As Integer) As ValueOfDouble
            If prefix IsNot Nothing Then
                denominator /= prefix.Factor
                denominatorUnit = New Unit(prefix, New UnitWithExponent() {denominatorUnit.ToUnitWithExponent()})
            End If
            If denominator = 0 Then Return Nothing

            Dim unit As AtomUnit
            If nominatorUnit = denominatorUnit Then
                unit = StandardUnits.Empty
            Else
                unit = New Unit(New UnitWithExponent() {nominatorUnit.ToUnitWithExponent(), denominatorUnit.ToUnitWithExponent(-1)})
            End If
            Return New ValueOfDouble(nominator / denominator, significantDigits, unit)
        End Function

    End Class

End Namespace
