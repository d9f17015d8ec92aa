''' <summary>
''' Turns the clamp sensor's realtime outputs into a measurement result. AddClampResult does nothing
''' unless the raw configuration marks the clamp as relevant. If the clamp is out of range, the
''' wrapper gets a fault and nothing else. Otherwise the integral, rate, rendered wave and time
''' offset are computed and passed to the wrapper. Every property is dereferenced on that path, so
''' all of them must be assigned before the call.
''' </summary>
Public Class ClampPostProcessor
    Private ReadOnly _sampleInterval As Double = DigitizerRawConfiguration.SampleInterval
    Public Property MeasurementWrapper As IMeasurementWrapper
    Public Property SensorStates As DigitizerSensorStates
    Public Property RawConfiguration As IDigitizerRawConfiguration
    Public Property RealtimeOutputs As Double()

    Public Property Accumulation As Double()
    Public Property WaveRenderer As ClampSensorWaveRenderer

    Public Sub AddClampResult()
        If (_RawConfiguration.IsSensorRelevant(Sensor.Clamp)) Then
            ' The early return stops any results from being reported next to the out-of-range
            ' fault.
            If (SensorStates.IsClampOutOfRange()) Then
                HandleOutOfRange()
                Return
            End If
            HandleInRange()
        End If
    End Sub

    Private Sub HandleOutOfRange()
        MeasurementWrapper.SetClampIsOutOfRange()
        MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorClampOutOfRange)
    End Sub

    Private Sub HandleInRange()
        Dim clampIntegral As Double = GetClampTotalIntegral()
        Dim clampRate As Double = GetClampTotalRate()
        Dim signFactor As Double = GetClampSignFactor()
        Dim sensorIndex As Integer = _RawConfiguration.SensorIndex(Sensor.Clamp)
        ' This is set before Render because the renderer multiplies each sample by it. The
        ' absolute integral and rate drop the sign, and this factor keeps the wave's polarity.
        WaveRenderer.SignFactor = signFactor
        Dim wave As Single() = WaveRenderer.Render(sensorIndex)
        ' PostDisplayStart is divided by 10000, so 2500 becomes 0.25.
        Dim sensorTimeOffset As Double = _RawConfiguration.DigitizerSettings.PostDisplayStart / 10000.0
        _MeasurementWrapper.SetmASensorResults(clampIntegral, clampRate, wave, sensorTimeOffset)
    End Sub

    Private Function GetClampTotalIntegral() As Double
        ' Slot 7 holds the total integral. Its magnitude is scaled down by 1000, so -2500 gives
        ' 2.5.
        Dim totalIntegral As Double = RealtimeOutputs(7)
        Return Math.Abs(totalIntegral / 1000.0)
    End Function

    Private Function GetClampTotalRate() As Double
        Dim totalRate As Double = RealtimeOutputs(8)
        Return Math.Abs(totalRate / 1000.0)
    End Function

    Private Function GetClampSignFactor() As Double
        ' A zero accumulation counts as positive and yields 1.0.
        Dim sign As Double = If(_Accumulation(8) < 0.0, -1.0, 1.0)
        Return sign
    End Function

    Private Function GetClampIntegral() As Double
        ' Multiplies the accumulated sum in slot 8 by the sample interval, divides by 1000 and
        ' returns the magnitude.
        Return Math.Abs((_Accumulation(8) * _sampleInterval) / 1000.0)
    End Function

End Class
