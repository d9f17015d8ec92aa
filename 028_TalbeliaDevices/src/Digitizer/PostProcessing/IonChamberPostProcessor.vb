' Builds ion chamber results. After the relevance and out-of-range checks, HandleInRange runs the
' following steps. It renders the wave, or leaves it Nothing. It flags wave suppression for a
' legacy chamber or inactive wave mode, and reports the caller's wave-mode flag. It computes the
' total dose from realtime slot 5 and the start and end rates, which are zeroed when
' IonChamberCapabilities forbids a rate. It adds dose-length product when a DLP chamber is
' connected, then sends everything to the wrapper. TriggerSettings and MainPulseDurationSeconds
' must be set before these checks consult them.
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer.PostProcessing
    Public Class IonChamberPostProcessor

        ''' <summary>
        ''' These keys are what SetWaveSuppression receives as the message, so anything matching on
        ''' them must use these exact strings.
        ''' </summary>
        Public Const WaveMessageWaveModeOff As String = "IchWaveMessageWaveModeOff"
        Public Const WaveMessageLegacyChamber As String = "IchWaveMessageLegacyChamber"

        Public Property MeasurementWrapper As IMeasurementWrapper

        ''' <summary>
        ''' Starts as a fresh instance and is normally replaced by the caller with the PCB states.
        ''' </summary>
        Public Property SensorStates As New DigitizerSensorStates

        ''' <summary>
        ''' Provides calibration data in 1/integer Gray
        ''' </summary>
        Public Property RawConfiguration As IDigitizerRawConfiguration


        Public Property RealtimeOutputs As Double()


        ''' <summary>
        ''' Needed for the setting WaveMode true/false when using standard mix mode.
        ''' </summary>
        Public Property TriggerSettings As TriggerSettings

        ''' <summary>
        ''' [sec]
        ''' </summary>
        Public Property MainPulseDurationSeconds As Double


        Public Property WaveRenderer As BufferChannelWaveRenderer

        Public Property IsWaveModeEnabled As Boolean


        Friend Sub AddIonChamberResult(sensorResults As SensorIntegrationResults,
                                       sensorEndResults As SensorIntegrationResults,
                                       pulseResults As PulseResults)

            If (Not _RawConfiguration.IsSensorRelevant(Sensor.IonChamber)) Then
                Exit Sub
            End If

            If (SensorStates.IsIonChamberOutOfRange()) Then
                HandleOutOfRange()
            Else
                HandleInRange(sensorResults, sensorEndResults, pulseResults)
            End If

        End Sub

        Private Sub HandleOutOfRange()
            Me.MeasurementWrapper.SetSensorOutOfRange(Sensors.IonChamber)
            Me.MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorIonChamberOutOfRange)
        End Sub

        Private Sub HandleInRange(sensorResults As SensorIntegrationResults,
                                  sensorEndResults As SensorIntegrationResults,
                                  pulseResults As PulseResults)

            ' The wave is decided before any flags are set. When it isn't saved, Nothing is passed
            ' on to SetDoseSensorResults.
            Dim wave() As Single = CalculateWave()
            SetWaveSuppressionFlagAndWarning()
            SetIsWaveModeEnabled()

            Dim integral As Double = CalculateIntegral()
            Dim rate As Double = CalculateRate(sensorResults.Rate)
            Dim rateEnd As Double = CalculateRate(sensorEndResults.Rate)
            Dim perPulse As Double = pulseResults.IonChamberDosePerPulse / 1000
            Dim waveDurationInSeconds As Double = _RawConfiguration.DigitizerSettings.PostDisplayStart / 10000

            SetDoseLengthProductResult(integral)
            SetResults(integral, rate, rateEnd, perPulse, wave, waveDurationInSeconds)
        End Sub

        Private Function IsTriggerAndHasNegativeDose() As Boolean
            Dim dose As Double = GetTotalDose()
            ' Example: trigger channel Trig and -200 in slot 5 gives a dose of -0.2, so this
            ' returns True and the wave is dropped.
            Return TriggerSettings.TriggerChannel = DigitizerInput.Trig AndAlso dose < 0
        End Function

        Private Function CalculateWave() As Single()
            Dim wave() As Single
            ' TriggerSettings is read only when a standard chamber is connected, because AndAlso
            ' short-circuits.
            If (CanSaveWave() AndAlso Not IsTriggerAndHasNegativeDose()) Then
                Dim sensorIndex As Integer = _RawConfiguration.SensorIndex(Sensor.IonChamber)
                wave = WaveRenderer.Render(sensorIndex)
            Else
                wave = Nothing
            End If
            Return wave
        End Function

        Private Function CanSaveWave() As Boolean
            Return RawConfiguration.IsStandardChamberConnected
        End Function

        Private Sub SetWaveSuppressionFlagAndWarning()

            Dim waveShouldBeSuppressed As Boolean
            Dim message As String

            ' A legacy chamber takes precedence over wave mode. A negative-dose trigger case with
            ' wave mode inactive sets no suppression flag.
            If (RawConfiguration.IsLegacyChamberConnected) Then
                waveShouldBeSuppressed = True
                message = WaveMessageLegacyChamber
            ElseIf (RawConfiguration.IsWaveModeInactive AndAlso Not IsTriggerAndHasNegativeDose()) Then
                waveShouldBeSuppressed = True
                message = WaveMessageWaveModeOff
            Else
                waveShouldBeSuppressed = False
                message = String.Empty
            End If

            ' This only ever sets suppression to True; nothing here clears an earlier flag.
            If (waveShouldBeSuppressed) Then
                _MeasurementWrapper.SetWaveSuppression(Sensors.IonChamber, True, message)
            End If

        End Sub

        Private Function CalculateRate(integratedRate As Double) As Double
            ' Example: an integrated rate of 3000 gives 3.0, or 0 when the capabilities forbid a
            ' rate.
            If (Not CanCalculateRate()) Then
                Return 0
            End If
            Return integratedRate / 1000
        End Function

        Private Sub SetDoseLengthProductResult(dose As Double)
            If (RawConfiguration.IsDlpChamberConnected) Then
                ' The dose passed in is the realtime total already divided by 1000, and the result
                ' is stored in gray-meter.
                Dim dlp As Double = DoseLengthProductCalculator.Calculate(dose)
                _MeasurementWrapper.SetMeasurementResult(ItemTypes.DoseLengthProduct, Sensors.IonChamber, UnitDefinitions.GrayMeter, dlp)
            End If
        End Sub

        Private Sub SetResults(integral As Double, rate As Double, rateEnd As Double, perPulse As Double, wave() As Single,
                               waveStartTime As Double)
            _MeasurementWrapper.SetDoseSensorResults(Sensors.IonChamber, integral, rate, wave, perPulse, waveStartTime)
            _MeasurementWrapper.SetDoseRateEndResult(Sensors.IonChamber, rateEnd)
        End Sub

        Private Function GetTotalDose() As Double
            Return _RealtimeOutputs(5) / 1000
        End Function

        Friend Function CanCalculateRate() As Boolean
            ' A new capabilities object is built on each call, so it always reflects the current
            ' configuration and duration.
            Dim capabilities As New IonChamberCapabilities(_RawConfiguration, _MainPulseDurationSeconds)
            Return capabilities.CanCalculateRate
        End Function

        Private Function CalculateIntegral() As Double
            Return GetTotalDose()
        End Function

        Private Sub SetIsWaveModeEnabled()
            ' Reports IsWaveModeEnabled exactly as the caller set it; it is not derived from the
            ' configuration here.
            _MeasurementWrapper.SetBooleanResult(ItemTypes.IsWaveModeEnabled, Sensors.IonChamber, _IsWaveModeEnabled)
        End Sub
    End Class
End Namespace
