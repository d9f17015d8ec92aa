' Drives a light measurement as a two-state trigger loop that runs on each call of
' HandleMeasurementPhase. While idle, it watches the aux rate from RealTimeOutputs(2) and starts a
' measurement once the rate rises above the trigger threshold. While measuring, each realtime
' update is pushed into a three-slot ring, and the measurement stops when the rate falls back to
' the threshold or below. On stopping, the post-processing step picks a value from the ring that
' comes from before the falling edge and records it as a luminance or illuminance result.
Imports MeasurementStateMapper = Obdedex.MeasurementFramework.Measurement.MeasurementState

Public Class LightMeasurementLoop
    Inherits MeasurementLoop

    ''' <summary>
    ''' Selects which of the two handlers runs on each phase call. It is set on trigger and cleared
    ''' on stop.
    ''' </summary>
    Private _isInMeasurement As Boolean = False

    ''' <summary>
    ''' Holds the aux rate of the last three realtime updates. _ringIndex points at the newest one.
    ''' </summary>
    Private _valueRing(2) As Double

    Private _ringIndex As Int32 = -1

    Private ReadOnly _triggerThreshold = 0.03

    Private ReadOnly _zeroThreshold = 0.017

    Private _firstCall As Boolean = True

    Protected Overrides Sub HandleMeasurementPhase()
        ' The digitizer is put into ZeroRefine only on the very first phase call. After that, only
        ' the trigger and stop transitions change its state.
        If _firstCall Then
            _firstCall = False
            DigitizerStateInternal = DigitizerState.ZeroRefine
        End If

        If _isInMeasurement Then
            HandleBeingInMeasurement()
        Else
            HandleBeingNotInMeasurement()
        End If

        ' The end check runs on every call, whichever of the two handlers ran before it.
        If HasMeasurementEnded() Then
            EndMeasurementCycle()
        End If
    End Sub

    Private Sub HandleBeingNotInMeasurement()
        If HasAuxTriggered() Then
            ChangeToTriggeredState()
        End If
    End Sub

    Private Function HasAuxTriggered() As Boolean
        Return GetAuxRate() > _triggerThreshold
    End Function

    ''' <summary>
    ''' Readings below 0.017 are forced to 0. For example, 0.01 is returned as 0, while 0.02 is
    ''' returned unchanged.
    ''' </summary>
    Protected Function GetAuxRate() As Double
        Dim auxRate As Double = RealTimeOutputs(2)

        If auxRate < _zeroThreshold Then
            auxRate = 0
        End If

        Return auxRate
    End Function

    Private Sub ChangeToTriggeredState()
        _isInMeasurement = True
        ' The ring is cleared before the new measurement starts, so values from an earlier
        ' measurement cannot be chosen as its result.
        ResetValueRing()

        DigitizerStateInternal = DigitizerState.RadiationMeasurement
        CreateNewMeasurementAndNotify()
        UpdateRealTimeOutput()

        _measurementWrapper.SetMeasurementState(MeasurementStateMapper.Entering)
        _measurementState = MeasurementState.[New]
    End Sub

    Private Sub ResetValueRing()
        Array.Clear(_valueRing, 0, _valueRing.Length)
        _ringIndex = -1
    End Sub

    Private Sub HandleBeingInMeasurement()
        If IsRealtimeUpdateAvailable() Then
            UpdateRealTimeOutput()
            ' The ring update and the stop check read the aux rate only after the conversion wait
            ' has returned.
            _realTimeValueConverter.WaitOnConversion()
            _measurementState = MeasurementState.Updated

            UpdateValueRing()

            If HasStopTriggerComeAround() Then
                ChangeToUntriggeredState()
            End If
        End If
    End Sub

    Private Sub UpdateValueRing()
        ' Starting from -1, the index runs 0, 1, 2, 0 and so on.
        _ringIndex = (_ringIndex + 1) Mod 3
        _valueRing(_ringIndex) = GetAuxRate()
    End Sub

    Private Function HasStopTriggerComeAround() As Boolean
        Return GetAuxRate() <= _triggerThreshold
    End Function

    Private Sub ChangeToUntriggeredState()
        DigitizerStateInternal = DigitizerState.ZeroRefine
        ' The converter is waited on before leaving the measurement and writing the result.
        _realTimeValueConverter.WaitOnConversion()
        _isInMeasurement = False
        _measurementWrapper.SetMeasurementState(MeasurementStateMapper.Leaving)
        _measurementState = MeasurementState.Finished

        MeasurementPostProcessing()
    End Sub

    Protected Overrides Sub MeasurementPostProcessing()
        Dim lastValidResult As Double = GetValueFromRing()

        If RawConfiguration.IsSensorRelevant(Sensor.LuminanceMeter) Then
            _measurementWrapper.SetMeasurementResult(ItemTypes.LuminanceRate, Sensors.Light, UnitDefinitions.CandelaPerSquareMeter, lastValidResult)
        Else
            _measurementWrapper.SetMeasurementResult(ItemTypes.IlluminanceRate, Sensors.Light, Obdedex.MeasurementFramework.Units.StandardUnits.Lux, lastValidResult)
        End If
    End Sub

    ''' <summary>
    ''' Prefers the value written two updates ago, then the one written one update ago, and only
    ''' then the newest value, which is the one at or below the stop threshold. Example: writes of
    ''' 5.0, 4.9 and 0.02 leave index 2 as newest, so the last value is 4.9, the second-to-last is
    ''' 5.0, and the result is 5.0. After a single update the two older slots are still zero from
    ''' the reset, so the newest value is used.
    ''' </summary>
    Private Function GetValueFromRing() As Double
        Dim valueToUse As Double

        Dim secondToLastValue As Double = GetSecondToLastValue()
        Dim lastValue As Double = GetLastValue()

        If secondToLastValue > 0 Then
            valueToUse = secondToLastValue
        ElseIf lastValue > 0 Then
            valueToUse = lastValue
        Else
            valueToUse = _valueRing(_ringIndex)
        End If

        Return valueToUse
    End Function

    Private Function GetLastValue() As Double
        ' Adding 3 keeps the left side of Mod non-negative. For _ringIndex 0 this gives slot 2.
        Dim lastValueIndex As Int32 = (_ringIndex + 3 - 1) Mod 3
        Return _valueRing(lastValueIndex)
    End Function

    Private Function GetSecondToLastValue() As Double
        Dim secondToLastValueIndex As Int32 = (_ringIndex + 3 - 2) Mod 3
        Return _valueRing(secondToLastValueIndex)
    End Function

End Class
