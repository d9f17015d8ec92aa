' Produces dose diode results. It skips irrelevant sensors and reports out-of-range faults.
' Otherwise it renders the wave from the diode's buffer page and takes the total dose from
' realtime output slot 3. Rate comes from the integration results and dose per pulse from the
' pulse results, each divided by 1000 before going to the wrapper.
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer.PostProcessing
    Friend Class DoseDiodePostProcessor

        ''' <summary>
        ''' The single divisor applied to the integral, the rate and the per-pulse dose alike.
        ''' </summary>
        Private Const MilliToGrayQuotient As Double = 1000

        Friend Property MeasurementWrapper As IMeasurementWrapper

        Friend Property SensorStates As DigitizerSensorStates

        Friend Property RawConfiguration As DigitizerRawConfiguration

        Friend Property RealtimeOutputs As Double()

        Friend Property WaveRenderer As BufferChannelWaveRenderer

        Friend Sub AddDoseDiodeResult(sensorResults As SensorIntegrationResults, pulseResults As PulseResults)

            If (Not _RawConfiguration.IsSensorRelevant(Sensor.DoseDiode)) Then
                Exit Sub
            End If

            If (SensorStates.IsDoseDiodeOutOfRange()) Then
                HandleOutOfRange()
            Else
                HandleInRange(sensorResults, pulseResults)
            End If

        End Sub

        Private Sub HandleOutOfRange()
            Me.MeasurementWrapper.SetSensorOutOfRange(Sensors.DoseDiode)
            Me.MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorDoseDiodeOutOfRange)
        End Sub

        Private Sub HandleInRange(sensorResults As SensorIntegrationResults, pulseResults As PulseResults)
            Dim sensorIndex As Integer = RawConfiguration.SensorIndex(Sensor.DoseDiode)
            Dim wave() As Single = WaveRenderer.Render(sensorIndex)

            Dim integral As Double = CalculateIntegral()
            Dim rate As Double = CalculateRate(sensorResults.Rate)
            Dim perPulse As Double = pulseResults.DoseDiodeDosePerPulse / MilliToGrayQuotient
            ' Same PostDisplayStart/10000 value as the other processors, given in the argument the
            ' ion chamber processor calls waveStartTime.
            Dim waveDurationInSeconds As Double = RawConfiguration.DigitizerSettings.PostDisplayStart / 10000

            _MeasurementWrapper.SetDoseSensorResults(Sensors.DoseDiode, integral, rate, wave, perPulse, waveDurationInSeconds)
        End Sub

        Private Function CalculateIntegral() As Double
            ' Example: 1500 in slot 3 gives 1.5.
            Return _RealtimeOutputs(3) / MilliToGrayQuotient
        End Function

        Private Function CalculateRate(integratedRate As Double) As Double
            Return integratedRate / MilliToGrayQuotient
        End Function
    End Class
End Namespace
