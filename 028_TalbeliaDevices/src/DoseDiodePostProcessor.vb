''' <summary>
''' Turns dose-diode realtime outputs into a measurement result. AddDoseDiodeResult does nothing
''' unless the configuration marks the diode as relevant. If the diode is out of range, it reports
''' only a fault. Otherwise it renders the wave and computes the integral, rate and per-pulse
''' average, which go to the wrapper together. All properties must be assigned before the call.
''' </summary>
Public Class DoseDiodePostProcessor
    Private ReadOnly _sampleInterval As Double = DigitizerRawConfiguration.SampleInterval

    Public Property MeasurementWrapper As IMeasurementWrapper
    Public Property SensorStates As DigitizerSensorStates
    Public Property RawConfiguration As DigitizerRawConfiguration

    Public Property RealtimeOutputs As Double()
    Public Property Accumulation As Double()
    Public Property MainPulseDurationSeconds As Double
    Public Property PulseCount As Integer
    Public Property FftPulseCount As Integer

    Public Property WaveRenderer As BufferChannelWaveRenderer
    Public Sub AddDoseDiodeResult()
        If (_RawConfiguration.IsSensorRelevant(Sensor.DoseDiode)) Then
            ' The early return keeps results from being set alongside the out-of-range fault.
            If (SensorStates.IsDoseDiodeOutOfRange()) Then
                HandleOutOfRange()
                Return
            End If
            HandleInRange()
        End If
    End Sub

    Private Sub HandleOutOfRange()
        MeasurementWrapper.SetDoseDiodeIsOutOfRange()
        MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorDoseDiodeOutOfRange)
    End Sub

    Private Sub HandleInRange()
        Dim sensorIndex As Integer = _RawConfiguration.SensorIndex(Sensor.DoseDiode)
        Dim exactWave As Single() = WaveRenderer.Render(sensorIndex)
        Dim integralCalculated As Double = CalculateIntegral()
        Dim rate As Double = CalculateRate()
        ' Uses the FFT pulse count when a kV stack is present and the plain count otherwise. For
        ' example, an integral of 6.0 with 4 FFT pulses gives 1.5. A count of 1 or less yields
        ' 0.0, so it never divides by zero.
        Dim averagePerPulse As Double = If(IsPulsed, integralCalculated / If(_RawConfiguration.IsSensorPresent(Sensor.kVStack), _FftPulseCount, _PulseCount), 0.0)
        ' PostDisplayStart is divided by 10000, so 2500 gives 0.25.
        Dim sensorTimeOffset As Double = _RawConfiguration.DigitizerSettings.PostDisplayStart / 10000.0
        _MeasurementWrapper.SetDoseSensorResults(Sensors.DoseDiode, integralCalculated, rate, exactWave, averagePerPulse, sensorTimeOffset)
    End Sub

    Private Function CalculateIntegral() As Double
        Dim integral As Double = _RealtimeOutputs(3)
        ' Slot 3 is divided by 1000 and, unlike the clamp values, keeps its sign.
        Dim result As Double = integral / 1000.0
        Return result
    End Function

    Private Function CalculateRate() As Double
        ' Rate is the integral per second of main pulse. A zero duration gives Infinity or NaN,
        ' not an exception.
        Return CalculateIntegral() / _MainPulseDurationSeconds
    End Function

    Private ReadOnly Property IsPulsed As Boolean
        Get
            ' This picks the same pulse count as the average calculation, so the two stay
            ' consistent.
            If (_RawConfiguration.IsSensorPresent(Sensor.kVStack)) Then
                Return _FftPulseCount > 1
            End If
            Return _PulseCount > 1
        End Get
    End Property
End Class
