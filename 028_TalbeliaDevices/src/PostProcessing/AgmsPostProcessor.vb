' Turns one multisensor (kV stack) measurement into results. It picks a sample window relative to
' the trigger, runs the native kVcalc integration over it, checks filtration and average kV
' against the stack calibration limits, then writes filtration, kV duration, average kV, HVL,
' dose, the kV wave and FFT ripple figures to the measurement wrapper. Every voltage, HVL and dose
' value goes through the corrector first. The integration indices and _kVResults are set first and
' read by every later step. The corrector is built after integration and before any Correct call.
' All native calls are serialised on NativeCallSyncObject, which the caller must set along with
' the other properties before AddResults.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.Devices.MathFunctions

Namespace PostProcessing
    Public Class AgmsPostProcessor
        Inherits AgmsPostProcessorBase

        ''' <summary>
        ''' Both the integration settings, once divided by 10000, and the trigger time are divided
        ''' by this interval to turn a time into a sample offset.
        ''' </summary>
        Private Shared ReadOnly SampleInterval As Double = DigitizerRawConfiguration.SampleInterval

#Region "Properties"

        Public Property TriggerTimeSec() As Double
        Public Property TriggerStartIndex() As Long
        Public Property TriggerStopIndex() As Long
        Public Property FftPulseCount() As Integer
        ''' <summary>
        ''' Caller-supplied renderer; CalculateMultisensorkVWave sets its start and stop indices
        ''' just before each render.
        ''' </summary>
        Public Property KvWaveRenderer() As KvWaveRenderer
        ''' <summary>
        ''' Lock shared by all native calls in this class; SyncLock throws if it is Nothing.
        ''' </summary>
        Public Property NativeCallSyncObject As Object
        ''' <summary>
        ''' Read only when a pre-pulse was detected; the trigger start index is subtracted from it
        ''' to give an offset.
        ''' </summary>
        Public Property MainPulseStartIndex() As Integer
        Public Property WasPrePulseDetected() As Boolean
#End Region

        ''' <summary>
        ''' Integration window handed to kVcalc and FFTkVp. The pair (0, 0) means no window, and
        ''' both validity checks reject it; the shifting logic keeps a negative stop at -1 or below,
        ''' so it never collapses to 0.
        ''' </summary>
        Private _kVIntegrationStartIndex As Long
        Private _kVIntegrationStopIndex As Long
        ''' <summary>
        ''' Replaced by each integration; filtration, kV, HVL and dose values are all read from the
        ''' latest instance.
        ''' </summary>
        Private _kVResults As kVResults
        ''' <summary>
        ''' Reused across measurements; both FFT calls fill it, and AddPpv and the other FFT adders
        ''' read it afterwards.
        ''' </summary>
        Private ReadOnly _fftResults As New FFTkVResults
        Private _kVSignalIsValid As Boolean

#Region "Add Multi (Only) Results"

        ''' <summary>
        ''' Calibration info is added before any integration, so it is recorded even when the window
        ''' later proves invalid; an out-of-range sensor state stops processing before that.
        ''' </summary>
        Public Sub AddResults()
            If Not IsSensorRelevant() Then
                Return
            End If

            If SensorStates.IsAgmsOutOfRange Then
                HandleOutOfRange()
                Return
            End If

            AddMultisensorCalibration()
            AddAgmsResults()
        End Sub

#Region "AddAgmsResults"

        ''' <summary>
        ''' Only a failed native kV calculation is turned into a fault; results written before the
        ''' exception stay in place, and other exceptions propagate.
        ''' </summary>
        Private Sub AddAgmsResults()
            Try
                TryAddAgmsResults()
            Catch ex As NativeCallToKvCalcFailedException
                MeasurementWrapper.SetFaultAndAddToErrorDescription(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' An invalid (0, 0) window ends processing silently: no dose results and no error are
        ''' added.
        ''' </summary>
        Private Sub TryAddAgmsResults()
            SetIntegrationInterval()

            If Not IntegrationIntervalIsValid() Then
                Return
            End If

            IntegrateAndCalculateAgmsResults()
        End Sub

#Region "Add Integration Interval"

        Private Sub SetIntegrationInterval()
            If WasPrePulseDetected Then
                SetIntegrationIntervalForDetectedPrePulse()
            Else
                SetIntegrationIntervalWithoutPrePulse()
            End If
        End Sub

        ''' <summary>
        ''' Example: main pulse at sample 1200 with trigger start 1000 gives start 200 and stop -1.
        ''' Equal indices give start 0, which still passes the check because stop is -1.
        ''' </summary>
        Private Sub SetIntegrationIntervalForDetectedPrePulse()
            _kVIntegrationStartIndex = _MainPulseStartIndex - TriggerStartIndex
            _kVIntegrationStopIndex = -1
        End Sub

        ''' <summary>
        ''' deltaT adds a positive configured start to the magnitude of a negative configured stop.
        ''' Example with a sample interval of 0.0001: start 0.01 and stop -0.01 give indices 100 and
        ''' -100 and deltaT 0.02. A 0.03 trigger time gives shiftFactor 0.75, so the indices become
        ''' 75 and -75. A trigger time under 0.025 gives (0, -1) instead. If both settings are 0,
        ''' the window stays (0, 0) and is rejected.
        ''' </summary>
        Private Sub SetIntegrationIntervalWithoutPrePulse()
            Dim kVIntegrationStart = RawConfiguration.DigitizerSettings.PostkVIntegrationStart / 10000
            Dim kVIntegrationStop = RawConfiguration.DigitizerSettings.PostkVIntegrationStop / 10000

            Dim deltaT As Double = Math.Max(kVIntegrationStart, 0) - Math.Min(kVIntegrationStop, 0)

            _kVIntegrationStartIndex = kVIntegrationStart / SampleInterval
            _kVIntegrationStopIndex = kVIntegrationStop / SampleInterval

            ' deltaT is 0 when the start is not positive and the stop is not negative; the
            ' configured indices are then used unchanged.
            If deltaT > 0 Then
                ' Shift the kV Integration window if the trigger time is very
                ' short or very long
                If TriggerTimeSec < 0.025 Then
                    ' Disable for very short pulses
                    _kVIntegrationStartIndex = 0
                    _kVIntegrationStopIndex = -1
                Else
                    ' The window is shortened only when the trigger time is less than twice
                    ' deltaT; longer triggers keep the configured indices.
                    Dim shiftFactor As Double = TriggerTimeSec / (2 * deltaT)
                    If (shiftFactor < 1) Then
                        If _kVIntegrationStartIndex > 0 Then
                            _kVIntegrationStartIndex = CInt(_kVIntegrationStartIndex * shiftFactor)
                        End If
                        If (_kVIntegrationStopIndex < 0) Then
                            ' Min with -1 stops rounding from turning a small negative stop into
                            ' 0, which would change how the window is read.
                            _kVIntegrationStopIndex = Math.Min(CInt(_kVIntegrationStopIndex * shiftFactor), -1)
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Only the exact pair (0, 0) is rejected; any other combination, including a start of 0
        ''' with a stop of -1, proceeds.
        ''' </summary>
        Private Function IntegrationIntervalIsValid() As Boolean
            Return Not (_kVIntegrationStartIndex = 0 And _kVIntegrationStopIndex = 0)
        End Function

#End Region

#Region "IntegrateAndCalculateAgmsResults"

        ''' <summary>
        ''' The corrector is created only after integration, so every Correct call below uses the
        ''' current MultiSensorCorrection. Both range errors can be set for one measurement. If
        ''' either range check fails, the full result set is skipped, and only AGMS-plus setups
        ''' still get dose results. A negative kVcalc result also reports low signal, and on AGMS
        ''' plus the dose results are then computed from realtime and native values.
        ''' </summary>
        Private Sub IntegrateAndCalculateAgmsResults()
            IntegrateMultisensorkV()
            CreateCorrector()
            If (_kVSignalIsValid) Then
                If IsFiltrationOutOfRange() Then
                    SetFiltrationOutOfRangeError()
                End If
                If IsAveragekVOutOfRange() Then
                    SetAveragekvOutOfRangeError()
                End If
                If Not IsFiltrationOutOfRange() And Not IsAveragekVOutOfRange() Then
                    CalculateAgmsResults()
                ElseIf RawConfiguration.IsAgmsPlusConnected Then
                    CalculateMultisensorDoseResults()
                End If
            Else
                SetSignalIsTooLowError()
                If RawConfiguration.IsAgmsPlusConnected Then
                    CalculateMultisensorDoseResults()
                End If
            End If
        End Sub

        ''' <summary>
        ''' A new kVResults is passed for each call, so no values carry over from earlier
        ''' measurements. A negative return marks the signal invalid. A non-negative return at or
        ''' above the calibration value BaseArray(36, 0) only raises the iterations flag and does
        ''' not block results.
        ''' </summary>
        Private Sub IntegrateMultisensorkV()

            _kVResults = New kVResults
            Dim result As Integer
            SyncLock _NativeCallSyncObject
                result = NativeMethods.kVcalc(_kVIntegrationStartIndex, _kVIntegrationStopIndex, _kVResults)
            End SyncLock

            _kVSignalIsValid = (result >= 0)

            If _kVSignalIsValid AndAlso (result >= RawConfiguration.kVCalibration.BaseArray(36, 0)) Then
                MeasurementWrapper.SetMeasurementResult(ItemTypes.KVIterationsReachedMaxLimit, Sensors.Multi, True)
            End If
        End Sub

        ''' <summary>
        ''' GetFiltration returns meters, so multiplying by 1000 compares millimetres with the
        ''' aluminium limits. Hitting either limit exactly counts as out of range. Example: a native
        ''' filtration of 2.5 on a non-mammo stack gives 0.0025 and then 2.5.
        ''' </summary>
        Private Function IsFiltrationOutOfRange() As Boolean
            Dim filtrationTemp As Double = GetFiltration() * 1000
            Dim filtrations As New KVStackCalibrationFiltrations(KvStackCalibration)

            Dim isTooLow As Boolean = filtrationTemp <= filtrations.MinmmAl
            Dim isTooHigh As Boolean = filtrationTemp >= filtrations.MaxmmAl

            Return isTooLow Or isTooHigh
        End Function

        Private Sub SetFiltrationOutOfRangeError()
            MeasurementWrapper.SetMeasurementResult(ItemTypes.FiltrationIsOutOfRange, Sensors.Multi, True)
            MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorFiltrationIsOutOfRange)
        End Sub

        ''' <summary>
        ''' Uses the raw native average before the kV-to-volt scaling and correction; equality with
        ''' either limit counts as out of range.
        ''' </summary>
        Private Function IsAveragekVOutOfRange() As Boolean

            Dim averageKVTemp As Double = _kVResults.AveragekV

            Dim isTooLow As Boolean = averageKVTemp <= KvStackCalibration.MinkV
            Dim isTooHigh As Boolean = averageKVTemp >= KvStackCalibration.MaxkV

            Return isTooLow Or isTooHigh
        End Function

        Private Sub SetAveragekvOutOfRangeError()
            MeasurementWrapper.SetMeasurementResult(ItemTypes.AveragekVIsOutOfRange, Sensors.Multi, True)
            MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorAveragekVIsOutOfRange)
        End Sub

#Region "CalculateAgmsResults"

        ''' <summary>
        ''' All of these read the same _kVResults, so they must run after IntegrateMultisensorkV;
        ''' the FFT step also reuses the integration indices.
        ''' </summary>
        Private Sub CalculateAgmsResults()

            SetMultisensorFiltration()
            SetKvWidth()
            SetAverageKv()
            SetHvl()

            CalculateMultisensorDoseResults()
            CalculateMultisensorkVWave()
            CalculateMultisensorFftResults()
        End Sub

        Private Sub SetMultisensorFiltration()

            Dim filtration As Double = GetFiltration()
            MeasurementWrapper.SetMeasurementResult(ItemTypes.Filtration, Sensors.Multi, StandardUnits.Meter, filtration)
        End Sub

        ''' <summary>
        ''' Mammo stacks with a non-aluminium filter report filtration in a unit 1000 times finer,
        ''' so they are divided by 1,000,000 instead of 1000. Example: 50 gives 0.00005 m, while 2.5
        ''' on any other stack gives 0.0025 m.
        ''' </summary>
        Private Function GetFiltration() As Double
            Dim filtration As Double
            If (KvStackCalibration.Modality = Modality.Mammo) AndAlso (KvStackCalibration.FilterMaterial <> AnodeFilterMaterial.Al) Then
                filtration = _kVResults.Filtration / 1000000
            Else
                filtration = _kVResults.Filtration / 1000
            End If

            Return filtration
        End Function

        Private Sub SetKvWidth()
            MeasurementWrapper.SetMeasurementResult(ItemTypes.KVDuration, Sensors.Multi, StandardUnits.Second, _kVResults.kVWidth)
        End Sub

        Private Sub SetAverageKv()
            'Start off by converting kV to volts
            Dim averageKv As Double = _kVResults.AveragekV * 1000
            'Apply a multiplicative correction to the average kV
            Dim correctedAverageKv As Double = _corrector.CorrectVoltage(averageKv)
            ' Stored in volts because the value was scaled by 1000 before correction.
            MeasurementWrapper.SetMeasurementResult(ItemTypes.KVAverage, Sensors.Multi, UnitDefinitions.Volt, correctedAverageKv)
        End Sub

        Private Sub SetHvl()
            ' Divided by 1000 before the HVL correction and stored in meters.
            Dim hvl As Double = _kVResults.HVL / 1000
            Dim correctedHvl = _corrector.CorrectHVL(hvl)
            MeasurementWrapper.SetMeasurementResult(ItemTypes.HVL, Sensors.Multi, StandardUnits.Meter, correctedHvl)
        End Sub
#End Region

#Region "Calculate AGMS Dose Results"

        ''' <summary>
        ''' The display start setting is scaled by the same 10000 divisor as the integration
        ''' settings. Dose per mAs is written only when a clamp sensor is also relevant.
        ''' </summary>
        Private Sub CalculateMultisensorDoseResults()
            Dim agmsTotalDose As Double = CalculateAgmsTotalDose()
            Dim doseRate As Double = CalculateAgmsRate()
            Dim dosePerPulse As Double = CalculateDosePerPulse()
            Dim doseWave As Single() = CalculateDoseWave()
            Dim startTicks As Double = RawConfiguration.DigitizerSettings.PostDisplayStart / 10000

            MeasurementWrapper.SetDoseSensorResults(Sensors.Multi, agmsTotalDose, doseRate,
                                          doseWave, dosePerPulse, startTicks)

            If RawConfiguration.IsSensorRelevant(Sensor.Clamp) Then
                Dim dosePermAs As Double = CalculateDosePerMas()
                MeasurementWrapper.SetMeasurementResult(ItemTypes.DosePermAs, Sensors.Multi, UnitDefinitions.GrayPerMilliAs, dosePermAs)
            End If
        End Sub

        ''' <summary>
        ''' Overrides the base so that a zero realtime dose falls back to the native integration
        ''' dose. Both sources are divided by 1000 before correction. Because CalculateAgmsRate
        ''' calls this method, the dose rate follows the same choice.
        ''' </summary>
        Protected Overrides Function CalculateAgmsTotalDose() As Double
            Dim agmsTotalDose As Double

            If RealtimeOutputs(12) = 0 Then
                agmsTotalDose = _kVResults.Dose / 1000
            Else
                agmsTotalDose = RealtimeOutputs(12) / 1000
            End If

            Return _corrector.CorrectDose(agmsTotalDose)
        End Function

        ''' <summary>
        ''' Uses the native per-pulse dose instead of dividing the total by the pulse count as the
        ''' base does; a single pulse or none gives 0 without correction.
        ''' </summary>
        Protected Overrides Function CalculateDosePerPulse() As Double
            Dim dosePerPulse As Double
            If IsPulsed Then
                dosePerPulse = _kVResults.DosePerPulse / 1000
                Return _corrector.CorrectDose(dosePerPulse)
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Unlike the other dose values, the native per-mAs dose is corrected without dividing by
        ''' 1000.
        ''' </summary>
        Private Function CalculateDosePerMas() As Double
            Dim dosePermAs As Double = _kVResults.DosePermAs
            Return _corrector.CorrectDose(dosePermAs)
        End Function

#End Region

        ''' <summary>
        ''' Re-derives the configured indices without the trigger-time shift and uses them only to
        ''' choose the render bounds. A negative configured start uses the computed start index
        ''' (which may be shifted or come from the pre-pulse), otherwise the trigger start. A
        ''' configured stop below the trigger-width sample count uses the trigger stop, otherwise
        ''' the computed stop. The choice follows the configured settings even when a pre-pulse set
        ''' the window.
        ''' </summary>
        Private Sub CalculateMultisensorkVWave()

            Dim kVIntegrationStart = RawConfiguration.DigitizerSettings.PostkVIntegrationStart / 10000
            Dim kVIntegrationStop = RawConfiguration.DigitizerSettings.PostkVIntegrationStop / 10000

            Dim kvIntegrationStartIdx As Long = kVIntegrationStart / SampleInterval
            Dim kvIntegrationStopIdx As Long = kVIntegrationStop / SampleInterval

            Dim kvStartIdx As Long
            Dim kvStopIdx As Long

            If (kvIntegrationStartIdx < 0) Then
                kvStartIdx = _kVIntegrationStartIndex
            Else
                kvStartIdx = _TriggerStartIndex
            End If

            If (kvIntegrationStopIdx < RawConfiguration.DigitizerSettings.PostSamplesInTriggerWidth) Then
                kvStopIdx = _TriggerStopIndex
            Else
                kvStopIdx = _kVIntegrationStopIndex
            End If

            _KvWaveRenderer.KVStartIndex = kvStartIdx
            _KvWaveRenderer.KVStopIndex = kvStopIdx

            Dim renderedKVWave = _KvWaveRenderer.Render(DataRow.KV_WAVE)
            ' Wave correction runs after rendering, so the renderer's output is never published
            ' uncorrected.
            renderedKVWave = _corrector.CorrectKVWave(renderedKVWave)
            Dim startTicks As Double = RawConfiguration.DigitizerSettings.PostDisplayStart / 10000
            MeasurementWrapper.SetMeasurementWave(ItemTypes.KVWave, Sensors.Multi, UnitDefinitions.Volt, renderedKVWave, startTicks)
        End Sub

        ''' <summary>
        ''' FFTkVp is called twice: once without a buffer to learn the sample count, and once with a
        ''' buffer of that size. PPV, pulse count and repetition frequency are added after any
        ''' second call, whatever it returns. The remaining FFT figures are added only for a
        ''' positive return, and non-positive returns become error flags instead. A count of 0 or
        ''' less skips the whole step.
        ''' </summary>
        Private Sub CalculateMultisensorFftResults()
            If IsKvIntegrationIntervalValid() Then
                Dim fftSampleCount As Integer = CalculateFftSampleCount()
                If fftSampleCount > 0 Then
                    Dim fftSuccess As Integer = CalculateFftSuccess(fftSampleCount)
                    AddPpv()
                    SetFftPulseCount()
                    AddPulseRepititionFrequency()
                    If fftSuccess > 0 Then
                        AddKvp()
                        AddAverageKv()
                        AddZeroToPeakRipple()
                        AddRmsKvNoise()
                        AddTimeCompressionFactor()
                        AddFftPeakRippleFrequency()
                    Else
                        AddFftErrorFlags(fftSuccess)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same condition as IntegrationIntervalIsValid, so it passes whenever this path is
        ''' reached.
        ''' </summary>
        Private Function IsKvIntegrationIntervalValid() As Boolean
            Return _kVIntegrationStartIndex <> 0 Or _kVIntegrationStopIndex <> 0
        End Function

        Private Function CalculateFftSampleCount() As Integer
            Dim fftSampleCount As Integer
            SyncLock _NativeCallSyncObject
                ' Passing Nothing as the buffer asks only for the sample count; the return value
                ' is used as the size of the buffer for the second call.
                fftSampleCount = NativeMethods.FFTkVp(_kVIntegrationStartIndex,
                                                      _kVIntegrationStopIndex,
                                                      Nothing,
                                                      _fftResults)
            End SyncLock
            Return fftSampleCount
        End Function

        Private Function CalculateFftSuccess(ByVal fftSampleCount As Integer)
            ' VB's "/" divides as a floating-point number and then rounds to an index. A count of
            ' 1024 gives a 2 x 513 array, and 1025 also ends at 512 under banker's rounding.
            Dim destinationArray(1, fftSampleCount / 2) As Single

            Dim fftSuccess As Integer

            ' The FFTkVp field is set to 1.0 before each call instead of carrying over the
            ' previous measurement's value.
            _fftResults.FFTkVp = 1.0

            SyncLock _NativeCallSyncObject
                fftSuccess = NativeMethods.FFTkVp(_kVIntegrationStartIndex,
                                                  _kVIntegrationStopIndex,
                                                  destinationArray,
                                                  _fftResults)
            End SyncLock
            Return fftSuccess
        End Function

        Private Sub AddPpv()
            Dim ppv As Double = _fftResults.PPV * 1000
            'Apply a multiplicative correction to the ppv
            Dim correctedPpv As Double = _corrector.CorrectVoltage(ppv)
            MeasurementWrapper.SetMeasurementResult(ItemTypes.KVPPV, Sensors.Multi, UnitDefinitions.Volt, correctedPpv)
        End Sub

        Private Sub SetFftPulseCount()
            ' The frequency times the main pulse duration is rounded into the integer property;
            ' for example, 30 Hz over 0.5 s gives 15.
            _FftPulseCount = _fftResults.PulseRepititionFrequency * MainPulseDurationSeconds
        End Sub

        Private Sub AddPulseRepititionFrequency()
            ' Single-pulse and non-pulsed exposures get no repetition frequency result.
            If Not IsPulsed Then
                Return
            End If

            MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftPulseRepitionFrequency, Sensors.Multi,
                                          CType(StandardUnits.Hertz, AtomUnit),
                                          _fftResults.PulseRepititionFrequency)
        End Sub

        Private Sub AddKvp()
            Dim kvp As Double = _fftResults.FFTkVp * 1000
            'Apply a multiplicative correction to the kVp
            Dim correctedFFTKvp As Double = _corrector.CorrectVoltage(kvp)
            MeasurementWrapper.SetMeasurementResult(ItemTypes.KiloVoltPeak, Sensors.Multi, UnitDefinitions.Volt, correctedFFTKvp)
        End Sub

        Private Sub AddAverageKv()
            Dim averageKv As Double = _fftResults.AveragekV * 1000
            'Apply a multiplicative correction to the average kV
            Dim correctedAverageKv As Double = _corrector.CorrectVoltage(averageKv)
            MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftAveragekV, Sensors.Multi, UnitDefinitions.Volt, correctedAverageKv)
        End Sub

        Private Sub AddZeroToPeakRipple()
            Dim zeroToPeakRipplekV As Double = _fftResults.ZeroToPeakRipple * 1000
            Dim correctedZeroToPeakRipplekV As Double = _corrector.CorrectVoltage(zeroToPeakRipplekV)
            MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftZeroToPeakRipple, Sensors.Multi,
                                          UnitDefinitions.Volt, correctedZeroToPeakRipplekV)
        End Sub

        Private Sub AddRmsKvNoise()
            Dim rmsKvNoise As Double = _fftResults.RMSkVNoise * 1000
            Dim correctedRmsKvNoise As Double = _corrector.CorrectVoltage(rmsKvNoise)
            MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftRMSkVNoise, Sensors.Multi,
                                          UnitDefinitions.Volt, correctedRmsKvNoise)
        End Sub

        Private Sub AddTimeCompressionFactor()
            MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftTimeCompressionFactor, Sensors.Multi,
                                          StandardUnits.Empty, _fftResults.TimeCompressionFactor)
        End Sub

        Private Sub AddFftPeakRippleFrequency()
            MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftPeakRippleFrequency, Sensors.Multi,
                                          CType(StandardUnits.Hertz, AtomUnit),
                                          _fftResults.FFTPeakRippleFrequency)
        End Sub

        Private Sub AddFftErrorFlags(ByVal fftSuccess As Object)
            ' Only -4 maps to too many drop-outs; every other non-positive code, including 0, is
            ' reported as insufficient points.
            If fftSuccess = -4 Then
                MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftTooManyDropOuts, Sensors.Multi, True)
            Else
                MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftInsufficientPoints, Sensors.Multi, True)
            End If
        End Sub

        Private Sub SetSignalIsTooLowError()
            MeasurementWrapper.SetMeasurementResult(ItemTypes.SignalIsTooLow, Sensors.Multi, True)
            MeasurementWrapper.SetFaultAndAddToErrorDescription(My.Resources.DeviceStrings.MeasurementErrorSignalIsTooLow)
        End Sub

#End Region

#End Region

#End Region

    End Class
End Namespace
