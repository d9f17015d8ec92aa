Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The mean width of the typical pulses in seconds: each pulse lasts one sample interval per
    ''' sample above the threshold.
    ''' </summary>
    Public Class PulseAverageWidthAlgorithm
        Inherits PulseAlgorithmBase

        Public Sub New(detection As PulseTypicalDetectionAlgorithm)
            MyBase.New(detection)
        End Sub

        Friend Overrides Function Calculate(inputs As AlgorithmInputs, pulses As IList(Of Pulse)) As ValueBase
            Dim trigger = PulseDetectionAlgorithm.GetTriggerWave(inputs)
            Dim width = pulses.Average(Function(p) (p.EndIndex - p.StartIndex + 1) * trigger.SampleInterval)
            Return New ValueOfDouble(width, SignificantDigits.Four, StandardUnits.Second)
        End Function

    End Class

End Namespace
