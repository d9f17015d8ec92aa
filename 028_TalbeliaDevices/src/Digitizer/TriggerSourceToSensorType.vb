Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units

Namespace Digitizer

    ''' <summary>
    ''' The sensor a trigger source stands for, and the wave (item type and unit) that sensor
    ''' triggers on.
    ''' </summary>
    Public NotInheritable Class TriggerSourceToSensorType

        Private Sub New()
        End Sub

        Public Shared Function Convert(triggerSource As TriggerSource) As SensorType
            Select Case triggerSource
                Case TriggerSource.MultiSensor
                    Return Sensors.Multi
                Case TriggerSource.IonChamber
                    Return Sensors.IonChamber
                Case TriggerSource.DAPChamber
                    Return Sensors.DAPChamber
                Case TriggerSource.DoseDiode
                    Return Sensors.DoseDiode
                Case TriggerSource.LightSensor
                    Return Sensors.Light
                Case TriggerSource.DAPCheckPlusSensor
                    Return Sensors.DAPCheckPlus
                Case TriggerSource.mA
                    Return Sensors.mA
                Case Else
                    Return Sensors.Null
            End Select
        End Function

        ''' <summary>
        ''' DAP sensors trigger on their DAP rate wave, the clamp on its current wave, the others
        ''' on their dose rate wave (as MeasurementWrapper stores them).
        ''' </summary>
        Public Shared Function GetTriggerWaveItemType(sensor As SensorType) As ItemType
            If sensor.Equals(Sensors.DAPChamber) OrElse sensor.Equals(Sensors.DAPCheckPlus) Then
                Return ItemTypes.DoseAreaProductRateWave
            ElseIf sensor.Equals(Sensors.mA) Then
                Return ItemTypes.CurrentWave
            Else
                Return ItemTypes.DoseRateWave
            End If
        End Function

        ''' <summary>
        ''' The unit of the wave GetTriggerWaveItemType names.
        ''' </summary>
        Public Shared Function GetTriggerWaveUnit(sensor As SensorType) As AtomUnit
            If sensor.Equals(Sensors.DAPChamber) OrElse sensor.Equals(Sensors.DAPCheckPlus) Then
                Return UnitDefinitions.GraySquareMeterPerSecond
            ElseIf sensor.Equals(Sensors.mA) Then
                Return StandardUnits.Ampere
            Else
                Return StandardUnits.GrayPerSecond
            End If
        End Function

    End Class

End Namespace
