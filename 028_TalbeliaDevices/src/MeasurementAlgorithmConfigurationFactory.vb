' Chooses the algorithm configuration for a single measurement. When the trigger sensor is the ion
' chamber and wave mode is off, the configuration without pulse algorithms is returned; otherwise
' the full one is. The two helper getters take the first matching item from the measurement's
' collection and return Nothing when it is absent or holds a different value type, and either
' Nothing falls back to the full configuration.
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values

Public Class MeasurementAlgorithmConfigurationFactory
    ''' <summary>
    ''' The return type is Object, so callers must cast to the configuration class they expect.
    ''' </summary>
    Public Shared Function GetConfig(ByVal measurement As SingleMeasurement) As Object
        If IsICTriggerAndWaveModeOff(measurement) Then
            Return New MeasurementAlgorithmConfigurationWithoutPulses
        Else
            Return New MeasurementAlgorithmConfiguration
        End If
    End Function

    Private Shared Function IsICTriggerAndWaveModeOff(ByVal measurement As SingleMeasurement) As Boolean
        Dim isWaveMode = GetIsWaveModeEnabledValue(measurement)
        Dim triggerSource = GetTriggerSensorValue(measurement)

        If triggerSource Is Nothing OrElse _
           isWaveMode Is Nothing Then
            Return False
        End If

        If ((triggerSource.Data).Equals(Sensors.IonChamber) AndAlso _
            (isWaveMode.Data = False)) Then

            Return True
        Else
            Return False
        End If
    End Function

    Private Shared Function GetIsWaveModeEnabledValue(ByVal measurement As SingleMeasurement) As ValueBase
        Dim item = measurement.MeasurementItemCollection.Items(ItemTypes.IsWaveModeEnabled).FirstOrDefault()
        If item IsNot Nothing Then
            Return TryCast(item.Result, ValueOfBoolean)
        Else
            Return Nothing
        End If
    End Function

    Private Shared Function GetTriggerSensorValue(ByVal measurement As SingleMeasurement) As ValueBase
        Dim item = measurement.MeasurementItemCollection.Items(ItemTypes.TriggerSensor).FirstOrDefault()
        If item IsNot Nothing Then
            Return TryCast(item.Result, ValueOfSensorType)
        Else
            Return Nothing
        End If
    End Function
End Class
