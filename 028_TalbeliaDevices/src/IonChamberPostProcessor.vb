' Turns the digitizer's ion chamber readings into dose results on the measurement wrapper.
' AddIonChamberResult does nothing unless the chamber is relevant. It then either reports out of
' range with a fault or, when in range, renders an optional wave, flags wave suppression and wave
' mode, and stores dose, rate, per-pulse dose and exposure time in one SetDoseSensorResults call.
' Every value comes from properties the caller sets beforehand, including RealtimeOutputs,
' TriggerSettings, the pulse counts and the main pulse duration.
Imports Obdedex.MeasurementFramework

Public Class IonChamberPostProcessor

    ''' <summary>
    ''' Message keys passed with wave suppression; the legacy chamber key takes precedence when both
    ''' conditions hold.
    ''' </summary>
    Public Const WaveMessageWaveModeOff = "IchWaveMessageWaveModeOff"
    Public Const WaveMessageLegacyChamber = "IchWaveMessageLegacyChamber"

    Private ReadOnly _sampleInterval As Double = DigitizerRawConfiguration.SampleInterval

    Private _MeasurementWrapper As IMeasurementWrapper
    Private _SensorStates As DigitizerSensorStates
    Private _RawConfiguration As IDigitizerRawConfiguration
    Private _RealtimeOutputs As Double()
    Private _TriggerSettings As TriggerSettings
    Private _Accumulation As Double()
    Private _MainPulseDurationSeconds As Double
    Private _PulseCount As Integer
    Private _FftPulseCount As Integer
    Private _WaveRenderer As BufferChannelWaveRenderer
    Private _IsWaveModeEnabled As Boolean

#Region "properties"

    Public Property MeasurementWrapper() As IMeasurementWrapper
        Get
            Return _MeasurementWrapper
        End Get
        Set(value As IMeasurementWrapper)
            _MeasurementWrapper = value
        End Set
    End Property

    Public Property SensorStates() As DigitizerSensorStates
        Get
            Return _SensorStates
        End Get
        Set(value As DigitizerSensorStates)
            _SensorStates = value
        End Set
    End Property

    Public Property RawConfiguration() As IDigitizerRawConfiguration
        Get
            Return _RawConfiguration
        End Get
        Set(value As IDigitizerRawConfiguration)
            _RawConfiguration = value
        End Set
    End Property

    Public Property RealtimeOutputs() As Double()
        Get
            Return _RealtimeOutputs
        End Get
        Set(value As Double())
            _RealtimeOutputs = value
        End Set
    End Property

    Public Property TriggerSettings() As TriggerSettings
        Get
            Return _TriggerSettings
        End Get
        Set(value As TriggerSettings)
            _TriggerSettings = value
        End Set
    End Property

    Public Property Accumulation() As Double()
        Get
            Return _Accumulation
        End Get
        Set(value As Double())
            _Accumulation = value
        End Set
    End Property

    Public Property MainPulseDurationSeconds() As Double
        Get
            Return _MainPulseDurationSeconds
        End Get
        Set(value As Double)
            _MainPulseDurationSeconds = value
        End Set
    End Property

    Public Property PulseCount() As Integer
        Get
            Return _PulseCount
        End Get
        Set(value As Integer)
            _PulseCount = value
        End Set
    End Property

    Public Property FftPulseCount() As Integer
        Get
            Return _FftPulseCount
        End Get
        Set(value As Integer)
            _FftPulseCount = value
        End Set
    End Property

    Public Property WaveRenderer() As BufferChannelWaveRenderer
        Get
            Return _WaveRenderer
        End Get
        Set(value As BufferChannelWaveRenderer)
            _WaveRenderer = value
        End Set
    End Property

    Public Property IsWaveModeEnabled() As Boolean
        Get
            Return _IsWaveModeEnabled
        End Get
        Set(value As Boolean)
            _IsWaveModeEnabled = value
        End Set
    End Property

#End Region

    Friend Sub AddIonChamberResult()
        ' Reads the field directly, so RawConfiguration must be set before this call.
        If Not _RawConfiguration.IsSensorRelevant(Sensor.IonChamber) Then
            ' don't set any results
            Return
        End If

        If SensorStates.IsIonChamberOutOfRange() Then
            HandleOutOfRange()
        Else
            HandleInRange()
        End If
    End Sub

    ''' <summary>
    ''' Out of range still reports wave suppression, so the reason for a missing wave is recorded
    ''' even though no dose results are written.
    ''' </summary>
    Private Sub HandleOutOfRange()
        MeasurementWrapper.SetIonChamberIsOutOfRange()
        SetWaveSuppressionFlagAndWarning()
        MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorIonChamberOutOfRange)
    End Sub

    Private Sub HandleInRange()
        ' With the chamber as trigger channel, a negative total dose ends processing with only a
        ' fault; no dose results or wave flags are written.
        If IsTriggerAndHasNegativeDose() Then
            SetIsTriggerWithNegativeDoseWarning()
            Return
        End If

        Dim pageIndex As Integer = _RawConfiguration.SensorIndex(Sensor.IonChamber)

        Dim IonChamberBuffer() As Single = Nothing

        ' Renders the page at the chamber's sensor index only for a standard chamber; otherwise
        ' the buffer stays Nothing and is passed on as such.
        If CanSaveWave() Then
            IonChamberBuffer = WaveRenderer.Render(pageIndex)
        End If

        SetWaveSuppressionFlagAndWarning() ' must be set also for out of range chambers

        SetIsWaveModeEnabled()

        Dim ionChamber As Double = CalculateIntegral()
        Dim rate As Double = CalculateRate()
        Dim pulseOnlyDose As Double
        ' Per-pulse dose divides by the same count that IsPulsed tested, so the divisor is at
        ' least 2 here; for example, a total of 0.012 over 4 pulses gives 0.003. Single-pulse or
        ' unpulsed exposures report 0.
        If IsPulsed Then
            pulseOnlyDose = ionChamber / If(_RawConfiguration.IsSensorPresent(Sensor.kVStack), _FftPulseCount, _PulseCount)
        Else
            pulseOnlyDose = 0.0R
        End If
        ' Scales the display start setting down by 10000, e.g. 25000 becomes 2.5.
        Dim exposureTime = _RawConfiguration.DigitizerSettings.PostDisplayStart / 10000.0R

        _MeasurementWrapper.SetDoseSensorResults(Sensors.IonChamber, ionChamber, rate, IonChamberBuffer, pulseOnlyDose, exposureTime)
    End Sub

    Private Function IsTriggerAndHasNegativeDose() As Boolean
        Dim totaldose = GetTotalDose()
        Return TriggerSettings.TriggerChannel = DigitizerInput.Chamber AndAlso totaldose < 0.0
    End Function

    Private Sub SetIsTriggerWithNegativeDoseWarning()
        MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.ErrorTextNegativeDose)
    End Sub

    Private Function CanSaveWave() As Boolean
        Return RawConfiguration.IsStandardChamberConnected
    End Function

    ''' <summary>
    ''' Sets suppression only when a condition holds and never clears an earlier flag. The legacy
    ''' chamber is checked first, so its message wins over the wave-mode-off message.
    ''' </summary>
    Private Sub SetWaveSuppressionFlagAndWarning()
        Dim isWaveSuppressed As Boolean
        Dim messageKey As String
        If RawConfiguration.IsLegacyChamberConnected Then
            isWaveSuppressed = True
            messageKey = WaveMessageLegacyChamber
        ElseIf RawConfiguration.IsWaveModeInactive Then
            isWaveSuppressed = True
            messageKey = WaveMessageWaveModeOff
        Else
            isWaveSuppressed = False
            messageKey = String.Empty
        End If
        If isWaveSuppressed Then
            _MeasurementWrapper.SetWaveSuppression(Sensors.IonChamber, True, messageKey)
        End If
    End Sub


    ''' <summary>
    ''' Divides total dose by the main pulse duration, e.g. 0.004 over 2.0 gives 0.002; when the
    ''' capability check refuses, the rate is 0.
    ''' </summary>
    Private Function CalculateRate() As Double
        Dim rate As Double
        If CanCalculateRate() Then
            rate = GetTotalDose() / MainPulseDurationSeconds
        Else
            rate = 0.0R
        End If
        Return rate
    End Function

    ''' <summary>
    ''' Reads element 5 of RealtimeOutputs and divides by 1000 (12 becomes 0.012); the negative-dose
    ''' check, the integral and the rate all use this value.
    ''' </summary>
    Private Function GetTotalDose() As Double
        Return _RealtimeOutputs(5) / 1000.0R
    End Function

    ''' <summary>
    ''' Scales element 6 of Accumulation by the sample interval and divides by 1000.
    ''' </summary>
    Private Function GetIntegratedDose() As Double
        Dim totaldose As Double = _Accumulation(6) * _sampleInterval / 1000.0R
        Return totaldose
    End Function

    ''' <summary>
    ''' Builds a fresh capability object on each call, so the answer reflects the current
    ''' RawConfiguration and MainPulseDurationSeconds.
    ''' </summary>
    Friend Function CanCalculateRate() As Boolean
        Dim lc As New IonChamberCapabilities(RawConfiguration, MainPulseDurationSeconds)
        Return lc.CanCalculateRate
    End Function

    Private Function CalculateIntegral() As Double
        Return GetTotalDose()
    End Function

    ''' <summary>
    ''' A kV stack, when present, selects the FFT pulse count instead of the plain count; more than
    ''' one pulse counts as pulsed.
    ''' </summary>
    Private ReadOnly Property IsPulsed As Boolean
        Get
            Dim pulsed As Boolean
            If _RawConfiguration.IsSensorPresent(Sensor.kVStack) Then
                pulsed = _FftPulseCount > 1
            Else
                pulsed = _PulseCount > 1
            End If
            Return pulsed
        End Get
    End Property

    Private Sub SetIsWaveModeEnabled()
        _MeasurementWrapper.SetBooleanResult(ItemTypes.IsWaveModeEnabled, Sensors.IonChamber, IsWaveModeEnabled)
    End Sub
End Class
