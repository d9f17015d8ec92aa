Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms

    ''' <summary>
    ''' The dynamic threshold the typical pulse detection uses, in the unit of the trigger wave.
    ''' </summary>
    Public Class PulseDynamicThresholdAlgorithm
        Implements IAlgorithmBase

        Private ReadOnly _detection As PulseTypicalDetectionAlgorithm

        Public Sub New(detection As PulseTypicalDetectionAlgorithm)
            _detection = detection
        End Sub

        Public Function Calculate(inputs As AlgorithmInputs) As ValueBase Implements IAlgorithmBase.Calculate
            ' Nothing when the total detection finds no pulse or lacks inputs; otherwise half the
            ' mean peak, e.g. peaks 80 and 100 give 45.
            Dim threshold = _detection.GetDynamicThreshold(inputs)
            If threshold Is Nothing Then Return Nothing
            Dim trigger = PulseDetectionAlgorithm.GetTriggerWave(inputs)
            ' The trigger wave is not Nothing here, since a threshold means pulses were found on
            ' it; the threshold is a level of its samples, hence its digits and unit.
            Return New ValueOfDouble(threshold.Value, trigger.SignificantDigits, trigger.Unit)
        End Function

    End Class

End Namespace
