Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The time integral of a wave (sum of the samples times the sample interval). The unit of the
    ''' result is the one the map gives for the wave's unit (Gy/s to Gy); a wave in a unit the map
    ''' lacks gives no result.
    ''' </summary>
    Public Class WaveIntegralAlgorithm
        Inherits WaveAlgorithmBase

        Private ReadOnly _integralUnits As Dictionary(Of AtomUnit, AtomUnit)

        Public Sub New(integralUnits As Dictionary(Of AtomUnit, AtomUnit))
            _integralUnits = integralUnits
        End Sub

        ''' <summary>
        ''' The unit of the integral of a wave in the given unit, or Nothing.
        ''' </summary>
        Public Function GetIntegralUnit(waveUnit As AtomUnit) As AtomUnit
            Dim integralUnit As AtomUnit = Nothing
            If waveUnit IsNot Nothing AndAlso _integralUnits.TryGetValue(waveUnit, integralUnit) Then Return integralUnit
            Return Nothing
        End Function

        Friend Overrides Function Calculate(wave As WaveSamples) As ValueBase
            Dim integralUnit = GetIntegralUnit(wave.Unit)
            If integralUnit Is Nothing Then Return Nothing
            Return New ValueOfDouble(WaveSamples.Integrate(wave.Samples, wave.SampleInterval), wave.SignificantDigits, integralUnit)
        End Function

    End Class

End Namespace
