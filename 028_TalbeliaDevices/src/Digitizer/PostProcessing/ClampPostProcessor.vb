' Produces clamp (mA) sensor results for a measurement. It skips the work when the clamp isn't
' relevant and reports a fault when the PCB states say it is out of range. Otherwise it reads the
' integral and rate from realtime output slots 7 and 8, renders the signed clamp wave, and hands
' everything to the wrapper. All properties must be set before AddClampResult is called.
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer.PostProcessing
    Friend Class ClampPostProcessor

        Private ReadOnly _sampleInterval As Double

        Public Sub New()
            _sampleInterval = DigitizerRawConfiguration.SampleInterval
        End Sub

        Friend Property MeasurementWrapper As IMeasurementWrapper

        Friend Property SensorStates As DigitizerSensorStates

        Friend Property RawConfiguration As IDigitizerRawConfiguration

        Friend Property RealtimeOutputs As Double()

        Friend Property WaveRenderer As ClampSensorWaveRenderer


        Friend Sub AddClampResult(sensorIntegrationResults As SensorIntegrationResults)
            If (Not _RawConfiguration.IsSensorRelevant(Sensor.Clamp)) Then
                Exit Sub
            End If

            If (SensorStates.IsClampOutOfRange()) Then
                HandleOutOfRange()
            Else
                HandleInRange(sensorIntegrationResults)
            End If
        End Sub

        Private Sub HandleOutOfRange()
            Me.MeasurementWrapper.SetSensorOutOfRange(Sensors.mA)
            Me.MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorClampOutOfRange)
        End Sub

        Private Sub HandleInRange(ByVal sensorIntegrationResults As SensorIntegrationResults)
            Dim integral As Double = GetClampTotalIntegral()
            Dim rate As Double = GetClampTotalRate()
            ' The reported totals are absolute values, so polarity is recovered from the
            ' integration result's sign and applied only to the wave.
            Dim signFactor As Double = GetClampSignFactor(sensorIntegrationResults.Integral)

            Dim sensorIndex As Integer = _RawConfiguration.SensorIndex(Sensor.Clamp)

            ' Must be set before Render, which reads it while copying samples. The value stays on
            ' the renderer for any later Render call.
            WaveRenderer.SignFactor = signFactor
            Dim wave() As Single = WaveRenderer.Render(sensorIndex)

            ' PostDisplayStart is divided by 10000. For example, 2500 becomes 0.25.
            Dim triggerDelayInSeconds As Double = _RawConfiguration.DigitizerSettings.PostDisplayStart / 10000

            _MeasurementWrapper.SetmASensorResults(integral, rate, wave, triggerDelayInSeconds)
        End Sub


        Private Function GetClampTotalIntegral() As Double
            Dim milliampSecondsToBaseQuotient As Double = 1000
            Dim milliAmpSeconds As Double = _RealtimeOutputs(7)
            ' Both signs map to the same magnitude: -12500 and 12500 both give 12.5.
            Return Math.Abs(milliAmpSeconds / milliampSecondsToBaseQuotient)
        End Function

        Private Function GetClampTotalRate() As Double
            Dim milliampSecondsToBaseQuotient As Double = 1000
            Dim milliamps As Double = _RealtimeOutputs(8)
            Return Math.Abs(milliamps / milliampSecondsToBaseQuotient)
        End Function

        Private Function GetClampSignFactor(integratedCharge As Double) As Double
            ' An integral of exactly zero counts as positive and leaves the wave unflipped.
            If integratedCharge < 0 Then
                Return -1
            End If
            Return 1
        End Function

    End Class
End Namespace
