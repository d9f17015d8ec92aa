' Turns one measurement's realtime outputs, integration results and pulse results into ion-chamber
' DAP readings and passes them to the measurement wrapper. AddResult acts only when the raw
' configuration marks the DAP chamber as relevant. If the sensor states report the ion chamber out
' of range, it records an out-of-range fault and stops. Otherwise it computes the DAP, the rate,
' the per-pulse DAP, the rendered wave and the wave's start time, and stores all five in one call.
' The configuration's sensor index picks the waveform page.
Imports System.Linq
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer.PostProcessing
  ''' <summary>
  ''' Extracts the DAP and Rate values from the realtimeResult.
  ''' </summary>
  Friend Class DAPChamberPostProcessor
    Private ReadOnly _rawConfig As IDigitizerRawConfiguration
    Private ReadOnly _sensorStates As DigitizerSensorStates
    Private ReadOnly _measurementWrapper As IMeasurementWrapper
    Private ReadOnly _waveRenderer As BufferChannelWaveRenderer

    Friend Sub New(rawConfig As IDigitizerRawConfiguration, sensorStates As DigitizerSensorStates, _
                   measurementWrapper As IMeasurementWrapper, waveRenderer As BufferChannelWaveRenderer)
      _rawConfig = rawConfig
      _sensorStates = sensorStates
      _measurementWrapper = measurementWrapper
      _waveRenderer = waveRenderer
    End Sub

    Friend Sub AddResult(ByVal realtimeResults As Double(), ByVal integrationResults As SensorIntegrationResults, pulseResults As PulseResults)
      If _rawConfig.IsSensorRelevant(Sensor.DAPChamber) Then
        ' An out-of-range chamber produces only the fault, and no DAP values are set for it on
        ' this pass.
        If _sensorStates.IsIonChamberOutOfRange() Then
          SetSensorError()
          Exit Sub
        End If

        Dim dap As Double = CalculateDAPResult(realtimeResults)
        Dim rate As Double = CalculateRateResult(integrationResults)
        Dim pulseDap As Double = CalculatePulseDapResult(pulseResults)
        Dim wave As Single() = CalculateWave()
        Dim startTime As Double = CalculateWaveStartTime()

        _measurementWrapper.SetDAPSensorResults(Sensors.DAPChamber, dap, rate, pulseDap, wave, startTime)
      End If
    End Sub

    Private Sub SetSensorError()
      _measurementWrapper.SetSensorOutOfRange(Sensors.DAPChamber)
      _measurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorDAPChamberOutOfRange)
    End Sub

    ''' <summary>
    ''' A missing realtime array gives 0 instead of an exception; otherwise element 5 is read, so
    ''' the array needs at least six entries.
    ''' </summary>
    Private Shared Function CalculateDAPResult(realtimeResults As Double()) As Double
      If realtimeResults Is Nothing Then
        Return 0
      End If

      Return realtimeResults(5) / 1000 'change to mGy*cm2
    End Function

    Private Shared Function CalculateRateResult(integrationResults As SensorIntegrationResults ) As Double
      Return integrationResults.Rate / 1000 'change to mGy*cm2
    End Function

    Private Shared Function CalculatePulseDapResult(pulseResults As PulseResults) As Double
      Return pulseResults.IonChamberDosePerPulse / 1000 'change to mGy*cm2
    End Function

    Private Function CalculateWave() As Single()
      Dim page As Integer = _rawConfig.SensorIndex(Sensor.DAPChamber)
      Return _waveRenderer.Render(page)
    End Function

    Private Function CalculateWaveStartTime() As Double
      Return _rawConfig.DigitizerSettings.PostDisplayStart / 10000
    End Function
  End Class
End Namespace
