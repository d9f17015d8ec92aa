' Produces the DAP, the DAP rate and the end-of-interval DAP rate for the DAPCheckPlus sensor from
' realtime outputs and two sets of integration results. Its collaborators are set through
' properties and not a constructor, so all five must be assigned before AddResult is called.
' AddResult acts only when the raw configuration marks the sensor as relevant. An out-of-range
' auxiliary input records a fault and removes any DAP and DAP-rate items already present, while an
' in-range input stores the computed values.
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer.PostProcessing

    ''' <summary>
    ''' Calculate DAP and DAP rate for sensor DAPCheckPlus.
    ''' </summary>
    ''' <remarks>Pulse DAP should probably be removed</remarks>
    Friend Class DAPCheckPlusPostProcessor
        Private Const DAPChannelIndex As Integer = 1
        Private Const MinuteToSecondFactor As Double = 60

        Friend Property MeasurementWrapper As IMeasurementWrapper
        Friend Property SensorStates As DigitizerSensorStates
        Friend Property RawConfiguration As DigitizerRawConfiguration
        Friend Property RealtimeOutputs As Double()
        Friend Property WaveRenderer As BufferChannelWaveRenderer


        Friend Sub AddResult(integrationResults As SensorIntegrationResults, integrationEndResults As SensorIntegrationResults)
            If RawConfiguration.IsSensorRelevant(Sensor.DAPCheckPlus) Then
                If SensorStates.IsAuxOutOfRange() Then
                    HandleOutOfRange()
                    Exit Sub
                End If

                HandleInRange(integrationResults, integrationEndResults)
            End If
        End Sub

        Private Sub HandleOutOfRange()
            MeasurementWrapper.SetSensorOutOfRange(Sensors.DAPCheckPlus)
            MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorDAPCheckPlusOutOfRange)
            ' Only the DAP and DAP-rate items are removed here, so a DoseAreaProductRateEnd item
            ' already stored for this sensor is left in place.
            ClearAll()
        End Sub

        Private Sub ClearAll()
            MeasurementWrapper.RemoveIfPresent(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus)
            MeasurementWrapper.RemoveIfPresent(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus)
        End Sub

        Private Sub HandleInRange(integrationResults As SensorIntegrationResults, integrationEndResults As SensorIntegrationResults)
            Dim dap As Double = CalculateDap()
            Dim rate As Double = integrationResults.Rate / MinuteToSecondFactor
            Dim rateEnd As Double = integrationEndResults.Rate / MinuteToSecondFactor
            Dim waveStartTime As Double = CalculateWaveStartTime()
            Dim wave As Single() = CalculateWave()

            ' Pulse DAP is always passed as 0 for this sensor, and the end rate goes into a
            ' separate item with an explicit gray-square-metre-per-second unit.
            MeasurementWrapper.SetDAPSensorResults(Sensors.DAPCheckPlus, dap, rate, 0, wave, waveStartTime)
            MeasurementWrapper.SetMeasurementResult(ItemTypes.DoseAreaProductRateEnd, Sensors.DAPCheckPlus, UnitDefinitions.GraySquareMeterPerSecond, rateEnd)
        End Sub

        Private Function CalculateDap() As Double
          ' Channel 1 of the realtime outputs holds the DAP, which is divided by 60 like both
          ' rates, so 120 becomes 2.
          Return RealtimeOutputs(DAPChannelIndex) / MinuteToSecondFactor
        End Function

        Private Function CalculateWaveStartTime() As Double
            Return RawConfiguration.DigitizerSettings.PostDisplayStart / 10000
        End Function

        Private Function CalculateWave() As Single()
            Dim page As Integer = RawConfiguration.SensorIndex(Sensor.DAPCheckPlus)
            Return WaveRenderer.Render(page)
        End Function
    End Class
End Namespace
