' Picks the algorithm configuration for one measurement. If the trigger sensor item is the ion
' chamber and the wave-mode flag item is false, it returns the configuration without pulses.
' Otherwise it returns the post-processing configuration, and that includes the case where either
' item is missing or holds another value type. Two helpers each take the first item of their type
' from the measurement's item collection and cast its result.
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions
Namespace CommonTypes
Public Class MeasurementAlgorithmConfigurationFactory

    Public Shared Function GetConfig(measurement As SingleMeasurement) As IParametrizeAVirtualMeasurement
        If IsICTriggerAndWaveModeOff(measurement) Then
            Return New MeasurementAlgorithmConfigurationWithoutPulses()
        End If
        Return New MeasurementCreatorConfigurationForPostProcessing()
    End Function

    Private Shared Function IsICTriggerAndWaveModeOff(measurement As SingleMeasurement) As Boolean
        Dim waveModeEnabled As ValueBase = GetIsWaveModeEnabledValue(measurement)
        Dim triggerSensor As ValueBase = GetTriggerSensorValue(measurement)
        ' A missing item, or a result of the wrong type, comes back as Nothing, so the default
        ' post-processing configuration is used.
        If (triggerSensor Is Nothing) OrElse (waveModeEnabled Is Nothing) Then Return False
        ' The DirectCast cannot fail, because the helper returns only a ValueOfBoolean or Nothing,
        ' and Nothing was ruled out above.
        If triggerSensor.Data.Equals(Sensors.IonChamber) AndAlso (DirectCast(waveModeEnabled, ValueOfBoolean)).Data = False Then Return True
        Return False
    End Function

    Private Shared Function GetIsWaveModeEnabledValue(measurement As SingleMeasurement) As ValueBase
        Dim input As MeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.IsWaveModeEnabled).FirstOrDefault
        If Not input Is Nothing Then
            Return TryCast(input.Result, ValueOfBoolean)
        End If
        Return Nothing
    End Function

    Private Shared Function GetTriggerSensorValue(measurement As SingleMeasurement) As ValueBase
        Dim input As MeasurementItem = measurement.MeasurementItemCollection.Items(ItemTypes.TriggerSensor).FirstOrDefault
        If Not input Is Nothing Then
            Return TryCast(input.Result, ValueOfSensorType)
        End If
        Return Nothing
    End Function

End Class
End Namespace
