Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The mean time from the start of one typical pulse to the start of the next, in seconds. It
    ''' takes two pulses at least.
    ''' </summary>
    Public Class PulsePeriodDurationAlgorithm
        Inherits PulseAlgorithmBase

        Public Sub New(detection As PulseTypicalDetectionAlgorithm)
            MyBase.New(detection)
        End Sub

        Friend Overrides Function Calculate(inputs As AlgorithmInputs, pulses As IList(Of Pulse)) As ValueBase
            If pulses.Count < 2 Then Return Nothing
            Dim period = (pulses(pulses.Count - 1).StartTime - pulses(0).StartTime) / (pulses.Count - 1)
            Return New ValueOfDouble(period, SignificantDigits.Four, StandardUnits.Second)
        End Function

    End Class

End Namespace
