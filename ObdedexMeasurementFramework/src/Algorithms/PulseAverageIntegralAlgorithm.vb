Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The mean over the typical pulses of the evaluated wave's integral within each pulse (dose
    ''' per pulse), in the unit the map gives for the wave's unit.
    ''' </summary>
    Public Class PulseAverageIntegralAlgorithm
        Inherits PulseAlgorithmBase

        Private ReadOnly _integral As WaveIntegralAlgorithm

        Public Sub New(detection As PulseTypicalDetectionAlgorithm, integralUnits As Dictionary(Of AtomUnit, AtomUnit))
            MyBase.New(detection)
            _integral = New WaveIntegralAlgorithm(integralUnits)
        End Sub

        Friend Overrides Function Calculate(inputs As AlgorithmInputs, pulses As IList(Of Pulse)) As ValueBase
            Dim wave = PulseDetectionAlgorithm.GetWave(inputs)
            If wave Is Nothing Then Return Nothing
            Dim unit = _integral.GetIntegralUnit(wave.Unit)
            Dim perPulse = SamplesPerPulse(wave, pulses)
            If unit Is Nothing OrElse perPulse.Count = 0 Then Return Nothing
            Return New ValueOfDouble(perPulse.Average(Function(samples) WaveSamples.Integrate(samples, wave.SampleInterval)), wave.SignificantDigits, unit)
        End Function

    End Class

End Namespace
