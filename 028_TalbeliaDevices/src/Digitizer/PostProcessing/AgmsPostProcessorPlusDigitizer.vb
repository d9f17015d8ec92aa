' Turns one multi-sensor digitizer capture into measurement results: range faults, calibration
' info, kV, filtration, HVL, FFT-derived voltages and dose, all written through
' MeasurementWrapper. AddResults is the only public entry point. It picks an integration interval,
' runs the native kVcalc over it (and again over an optional end interval), then builds a
' MultiSensorCorrector from the raw HVL, and every voltage, HVL and dose passes through that
' corrector before it is stored. Integration indices, kV results and the corrector sit in private
' fields shared between steps, so the call order inside IntegrateAndCalculateAgmsResults matters.
' Each native call runs under SyncLock on NativeCallSyncObject, and the properties read here must
' be assigned by the caller before AddResults.
Imports Obdedex.LogWrapper
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer.Exceptions
Imports Talbelia.Devices.My.Resources
Imports Obdedex.MeasurementFramework.Units

Namespace Digitizer.PostProcessing
    Public Class AgmsPostProcessorPlusDigitizer
        Private Shared ReadOnly Log As New Logger("Talbelia.Devices.AgmsPostProcessor")

        ''' <summary>
        ''' Trigger time in seconds. When no pre-pulse was found, it is compared with 0.025 and with
        ''' the configured interval length to decide how far the integration interval is shortened.
        ''' </summary>
        Public Property TriggerTimeSec As Double
        ''' <summary>
        ''' Subtracted from MainPulseStartIndex to give a pre-pulse integration start relative to
        ''' the trigger. It is also the kV wave start when the configured start is not negative.
        ''' </summary>
        Public Property TriggerStartIndex As Long
        ''' <summary>
        ''' Used as the kV wave stop when the configured stop index is below
        ''' PostSamplesInTriggerWidth.
        ''' </summary>
        Public Property TriggerStopIndex As Long
        Public Property TriggerSampleCount As Long
        Public Property PulseRate As Double
        Public Property KvWaveRenderer As KvWaveRenderer
        ''' <summary>
        ''' Lock shared with other users of the native routines. It must be non-Nothing before
        ''' AddResults, because SyncLock on Nothing throws.
        ''' </summary>
        Public Property NativeCallSyncObject As Object
        ''' <summary>
        ''' Absolute sample index; for example, 1200 with TriggerStartIndex 1000 gives an
        ''' integration start of 200.
        ''' </summary>
        Public Property MainPulseStartIndex As Integer
        Public Property WasPrePulseDetected As Boolean
        Public Property MeasurementWrapper As IMeasurementWrapper
        Public Property RawConfiguration As IDigitizerRawConfiguration
        ''' <summary>
        ''' Indexed by RealTimePostProcessorResults. An AGMSDose entry of exactly 0 is treated as no
        ''' realtime dose, and the kVcalc dose is used instead.
        ''' </summary>
        Public Property RealtimeOutputs As Double()
        Public Property WaveRenderer As BufferChannelWaveRenderer
        Public Property MultiSensorCorrection As IMultisensorCorrectionBase
        Public Property KvStackCalibration As MultiSensorCalibration.KVStackCalibration

        Public Property MainPulseDurationSeconds As Double
        Public Property SensorStates As DigitizerSensorStates
        Public Property EndResultsIntervalCalculator As EndResultsIntervalCalculator
        ''' <summary>
        ''' Gates the end outputs (average kV end, HVL end, filtration end, dose rate end). The end
        ''' integration itself runs whether or not this is set.
        ''' </summary>
        Friend Property ShouldIncludeEndResults As Boolean

        ''' <summary>
        ''' Seconds per sample: configured times in seconds are divided by it to get sample indices.
        ''' </summary>
        Private Shared ReadOnly SampleInterval As Double = DigitizerRawConfiguration.SampleInterval

        ''' <summary>
        ''' Bounds handed to kVcalc and reused for the FFT and kV wave. Both being 0 means no usable
        ''' interval, and the stop may be negative, such as -1 in the whole-trigger and pre-pulse
        ''' cases.
        ''' </summary>
        Private _kVIntegrationStartIndex As Long
        Private _kVIntegrationStopIndex As Long
        Private _fftStartIndex As Long
        Private _fftStopIndex As Long
        ''' <summary>
        ''' Filled by the main kVcalc. _kvEndResults holds either the end-interval results or, when
        ''' the end interval is invalid, the same object as _kvResults.
        ''' </summary>
        Private _kvResults As KVResults
        Private _kvEndResults As KVResults
        ''' <summary>
        ''' One instance is passed to both FFTkVp calls and then read by every FFT Add method.
        ''' </summary>
        Private ReadOnly _fftResults As New FFTkVResults
        Private _kVSignalIsValid As Boolean
        Private _wasMsLowDoseModeUsed As Boolean
        Private _hasValidEndInterval As Boolean
        ''' <summary>
        ''' Built after integration from the raw HVL, or from HVL 0 in low-dose mode. Every later
        ''' voltage, HVL and dose step reads it, so it must exist before them.
        ''' </summary>
        Private _corrector As MultiSensorCalibration.MultiSensorCorrector

        ''' <summary>
        ''' Divisor for dose, dose rate, dose per pulse and dose rate end. The base value 1 leaves
        ''' them unchanged, and derived classes may override it.
        ''' </summary>
        Protected Overridable ReadOnly Property DoseCorrectionFactor As Double
            Get
                Return 1
            End Get
        End Property

        ''' <summary>
        ''' True for two or more pulses; it gates dose per pulse and the FFT pulse repetition
        ''' frequency.
        ''' </summary>
        Private ReadOnly Property IsPulsed As Boolean
            Get
                Return PulseCount > 1
            End Get
        End Property

        Private ReadOnly Property PulseCount As Integer
            Get
                Return SensorStates.Pulses
            End Get
        End Property


        ''' <summary>
        ''' Writes nothing when the multi sensor is not relevant. An out-of-range sensor gets only
        ''' the fault, without calibration info or any results.
        ''' </summary>
        Public Sub AddResults()
            If IsSensorRelevant() Then
                If SensorStates.IsAgmsOutOfRange() Then
                    HandleOutOfRange()
                Else
                    AddMultisensorCalibration()
                    AddAgmsResults()
                End If
            End If
        End Sub

        Private Function IsSensorRelevant() As Boolean
            Return _RawConfiguration.IsSensorRelevant(Sensor.Multi)
        End Function

        Private Sub HandleOutOfRange()
            MeasurementWrapper.SetSensorOutOfRange(Sensors.Multi)
            MeasurementWrapper.SetFaultAndAddToErrorDescription(DeviceStrings.MeasurementErrorAgmsOutOfRange)
        End Sub

        ''' <summary>
        ''' One object carries both calibration and correction and is handed to both Add calls.
        ''' </summary>
        Private Sub AddMultisensorCalibration()
            Dim agmsCalibration = New MultisensorCalibrationAndCorrection(
                _RawConfiguration.kVCalibration,
                _MultiSensorCorrection)

            MeasurementWrapper.AddMultisensorBaseCalibrationInfo(agmsCalibration)
            MeasurementWrapper.AddMultisensorBaseCorrectionInfo(agmsCalibration)
        End Sub

        ''' <summary>
        ''' Only a failed native kVcalc becomes a fault carrying its message; any other exception
        ''' propagates to the caller.
        ''' </summary>
        Private Sub AddAgmsResults()
            Try
                TryAddAgmsResults()
            Catch ex As NativeCallToKvCalcFailedException
                Log.Log(LogLevel.Trace, "AgHost::kVcalc::Failed::" & ex.Message)
                MeasurementWrapper.SetFaultAndAddToErrorDescription(ex.Message)
                Return
            End Try
        End Sub

        ''' <summary>
        ''' If both indices end up 0, the measurement gets no multi-sensor kV or dose results and no
        ''' error either.
        ''' </summary>
        Private Sub TryAddAgmsResults()
            SetIntegrationInterval()

            If IntegrationIntervalIsValid() Then
                IntegrateAndCalculateAgmsResults()
            End If
        End Sub

        Private Sub SetIntegrationInterval()
            If WasPrePulseDetected Then
                SetIntegrationIntervalForDetectedPrePulse()
            Else
                SetIntegrationIntervalWithoutPrePulse()
            End If
        End Sub

        ''' <summary>
        ''' With a pre-pulse, integration starts at the main pulse relative to the trigger start,
        ''' and the stop is -1, as in the whole-trigger case below.
        ''' </summary>
        Private Sub SetIntegrationIntervalForDetectedPrePulse()
            _kVIntegrationStartIndex = _MainPulseStartIndex - TriggerStartIndex
            _kVIntegrationStopIndex = -1
        End Sub

        Private Sub SetIntegrationIntervalWithoutPrePulse()
            ' Settings are in ten-thousandths of a second: a setting of 50 gives 0.005 s.
            Dim intervalStartSeconds As Double = RawConfiguration.DigitizerSettings.PostkVIntegrationStart / 10000
            Dim intervalStopSeconds As Double = RawConfiguration.DigitizerSettings.PostkVIntegrationStop / 10000
            ' Counts only a positive start and a negative stop: start 0.005 s and stop -0.01 s
            ' give 0.005 + 0.01 = 0.015 s. A start at or below 0 together with a stop at or above
            ' 0 gives 0, and the indices stay as configured.
            Dim intervalTimeSeconds As Double = Math.Max(intervalStartSeconds, 0) - Math.Min(intervalStopSeconds, 0)

            ' Rounded to the nearest sample; CLng rounds halves to even.
            _kVIntegrationStartIndex = CLng(intervalStartSeconds / SampleInterval)
            _kVIntegrationStopIndex = CLng(intervalStopSeconds / SampleInterval)

            If intervalTimeSeconds > 0 Then
                If TriggerTimeSec < 0.025 Then
                    ' they don't watch the 1st 25 milliseconds of a contact exposure at any kV and over.
                    ' so shorten them in this case so that the whole trigger is integrated.
                    _kVIntegrationStartIndex = 0
                    _kVIntegrationStopIndex = -1
                Else
                    ' The pulse width may be less then four or five milliseconds. 
                    ' Therefore, making intervals that are independent from the pulse width generally fail.
                    ' In these cases, the default interval that does not include a prepulse is shortened to 50% of the trigger time.
                    ' This does seem arbitrary, but it quite clearly splits the trigger.
                    ' Exposures are not normally less than 50 milliseconds, yet 50% of the following samples works well enought.

                    Dim ratio As Double = TriggerTimeSec / (2 * intervalTimeSeconds)

                    ' A ratio below 1 means the trigger is shorter than twice the interval.
                    ' Example: a trigger of 0.027 s with an interval of 0.015 s gives 0.027 /
                    ' 0.030 = 0.9, so start index 100 becomes 90 and stop index -200 becomes -180.
                    ' At a ratio of 1 or more the indices are kept.
                    If ratio < 1 Then
                        ' Only a positive start is scaled; a zero or negative start stays
                        ' unchanged.
                        If _kVIntegrationStartIndex > 0 Then
                            _kVIntegrationStartIndex = CInt(_kVIntegrationStartIndex * ratio)
                        End If

                        If _kVIntegrationStopIndex < 0 Then
                            ' CInt(-2 * 0.2) = CInt(-0.4) is 0, and Min turns that into -1, so a
                            ' shortened stop never becomes 0.
                            _kVIntegrationStopIndex = Math.Min(CInt(_kVIntegrationStopIndex * ratio), -1)
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' VB Or evaluates both sides. The result is true unless both indices are 0.
        ''' </summary>
        Private Function IntegrationIntervalIsValid() As Boolean
            Return _kVIntegrationStartIndex <> 0 Or _kVIntegrationStopIndex <> 0
        End Function

        ''' <summary>
        ''' The corrector needs the HVL from the kVcalc run just before it, so these two calls must
        ''' stay in this order.
        ''' </summary>
        Private Sub IntegrateAndCalculateAgmsResults()
            IntegrateMultisensorkV()
            CreateCorrectorFromRawHvl()

            ' A negative kVcalc status gives only the signal-too-low fault. Status 0 takes the
            ' low-dose path, and a positive status takes the full kV, end and dose path.
            If Not _kVSignalIsValid And Not _wasMsLowDoseModeUsed Then
                SetSignalIsTooLowError()
            ElseIf _wasMsLowDoseModeUsed Then
                CalculateResultsForLowDoseMode()
            Else
                CalculateKvResults()
                IntegrateMultisensorkVEnd()
                ' The end integration must precede CalculatekvEndResults and CalculateDoseResults,
                ' which read _kvEndResults and _hasValidEndInterval.
                CalculatekvEndResults()
                CalculateDoseResults()
            End If
        End Sub

        Private Sub CalculateResultsForLowDoseMode()
            ' Replaces the raw-HVL corrector with one built for HVL 0. In this mode only dose and
            ' clamp results are written, with no kV, filtration or FFT values.
            CreateCorrector(0)
            SetFlagFor_LowDoseModeWasUsed()
            CalculateMultisensorDoseResults()
            CalculateClampResults()
        End Sub

        Private Sub CreateCorrector(hvlInMeter As Double)
            _corrector = New MultiSensorCalibration.MultiSensorCorrector(MultiSensorCorrection, hvlInMeter)
        End Sub

        ''' <summary>
        ''' Low-dose mode is reported both as a result flag and as a fault text.
        ''' </summary>
        Private Sub SetFlagFor_LowDoseModeWasUsed()
            MeasurementWrapper.SetMeasurementResult(
                                ItemTypes.WasLowDoseModeUsed,
                                Sensors.Multi,
                                True)
            MeasurementWrapper.SetFaultAndAddToErrorDescription(DeviceStrings.MeasurementErrorWasLowDoseModeUsed)
        End Sub

        ''' <summary>
        ''' Filtration and average kV are judged separately. A too-low filtration still lets kV
        ''' results through, but a too-high filtration or an out-of-range average kV blocks the
        ''' pulse rate, kV width, average kV, kV wave, FFT and HVL outputs.
        ''' </summary>
        Private Sub CalculateKvResults()
            Dim isFiltrationOutOfRange As Boolean = Me.IsFiltrationOutOfRange(_kvResults.Filtration)
            Dim isAveragekVOutOfRange As Boolean = Me.IsAveragekVOutOfRange(_kvResults.AveragekV)

            If isFiltrationOutOfRange Then
                SetFiltrationOutOfRangeError()
            Else
                SetMultisensorFiltration()
            End If

            If isAveragekVOutOfRange Then
                SetAveragekvOutOfRangeError()
            Else
                If Not IsFiltrationTooHigh(_kvResults.Filtration) Then
                    CalculateAndSetkVResults()
                End If
            End If
        End Sub

        Private Sub CreateCorrectorFromRawHvl()
            Dim hvl As Double = GetRawHvl()
            CreateCorrector(hvl)
        End Sub

        Private Function GetRawHvl() As Double
            Const millimeterToMeter As Integer = 1000
            ' kVcalc HVL is divided by 1000 for the corrector: 2.5 becomes 0.0025, matching the
            ' metre unit used for HVL results.
            Return _kvResults.HVL / millimeterToMeter
        End Function

        ''' <summary>
        ''' Repeats the main range checks on the end results but raises no fault; out-of-range end
        ''' values are simply omitted.
        ''' </summary>
        Private Sub CalculatekvEndResults()
            If ShouldIncludeEndResults Then
                If _hasValidEndInterval Then
                    Dim isFiltrationOutOfRange As Boolean = Me.IsFiltrationOutOfRange(_kvEndResults.Filtration)
                    Dim isAveragekVOutOfRange As Boolean = Me.IsAveragekVOutOfRange(_kvEndResults.AveragekV)

                    If (Not isAveragekVOutOfRange) And
                                         (Not IsFiltrationTooHigh(_kvEndResults.Filtration)) Then

                        SetAverageKvEnd()
                        SetHvlEnd()
                    End If

                    If Not isFiltrationOutOfRange Then
                        SetMultisensorFiltrationEnd()
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Dose is reported when both main checks pass, or whenever IsAgmsPlusConnected is set,
        ''' regardless of those checks.
        ''' </summary>
        Private Sub CalculateDoseResults()
            If ((Not IsFiltrationOutOfRange(_kvResults.Filtration)) AndAlso
                (Not IsAveragekVOutOfRange(_kvResults.AveragekV))) OrElse
                  RawConfiguration.IsAgmsPlusConnected Then
                CalculateMultisensorDoseResults()
                CalculateMultisensorDoseRateEndResult()
                CalculateClampResults()
            End If
        End Sub


        ''' <summary>
        ''' Resets the results and the low-dose flag on each run, then calls kVcalc once under the
        ''' shared lock. Its status code decides the rest of the flow.
        ''' </summary>
        Private Sub IntegrateMultisensorkV()
            _kvResults = New KVResults
            Dim kVcalcSuccess As Integer = 0

            _wasMsLowDoseModeUsed = False

            SyncLock _NativeCallSyncObject
                Log.Log(LogLevel.Trace, "AgHost::kVcalc::Begin::" & Environment.TickCount)
                kVcalcSuccess = NativeMethods.kVcalc(_kVIntegrationStartIndex, _kVIntegrationStopIndex, _kvResults)
                Log.Log(LogLevel.Trace, "AgHost::kVcalc::End::" & Environment.TickCount)
            End SyncLock

            ' Status below 0 means an invalid signal, 0 means a valid signal in low-dose mode, and
            ' above 0 means full results.
            _kVSignalIsValid = kVcalcSuccess >= 0
            _wasMsLowDoseModeUsed = kVcalcSuccess = 0

            ' A status at or above the calibration base array entry (36, 0) raises the
            ' iteration-limit flag. This is only a flag and does not stop the results.
            If _kVSignalIsValid AndAlso kVcalcSuccess >= RawConfiguration.kVCalibration.BaseArray(36, 0) Then
                MeasurementWrapper.SetMeasurementResult(ItemTypes.KVIterationsReachedMaxLimit, Sensors.Multi, True)
            End If

        End Sub

        ''' <summary>
        ''' Runs a second kVcalc over the interval from EndResultsIntervalCalculator without
        ''' checking its status. When that interval is invalid, the end results share the main
        ''' results and _hasValidEndInterval = False suppresses every end output.
        ''' </summary>
        Private Sub IntegrateMultisensorkVEnd()
            Dim endInterval As EndResultsInterval = EndResultsIntervalCalculator.Calculate()

            If endInterval.IsValid Then
                SyncLock NativeCallSyncObject
                    ' CInt rounds to nearest with halves to even, and throws OverflowException
                    ' outside the Integer range.
                    Dim startSampleShift = CInt(endInterval.StartSampleShift)
                    Dim stopSampleShift = CInt(endInterval.StopSampleShift)
                    Dim results As New KVResults

                    Log.Log(LogLevel.Trace, "AgHost::kVcalc::Begin::" & Environment.TickCount)
                    NativeMethods.kVcalc(startSampleShift, stopSampleShift, results)
                    Log.Log(LogLevel.Trace, "AgHost::kVcalc::End::" & Environment.TickCount)

                    _kvEndResults = results
                    _hasValidEndInterval = True
                End SyncLock
            Else
                _kvEndResults = _kvResults
                _hasValidEndInterval = False
            End If
        End Sub
        ''' <summary>
        ''' Both bounds are inclusive: a value equal to MaxmmAl or MinmmAl counts as out of range.
        ''' </summary>
        Private Function IsFiltrationOutOfRange(filtration As Double) As Boolean
            Return IsFiltrationTooHigh(filtration) Or IsFiltrationTooLow(filtration)
        End Function

        Private Function IsFiltrationTooHigh(filtration As Double) As Boolean
            Dim filtrationMillimeters As Double = GetFiltrationMillimeters(filtration)
            ' A new KVStackCalibrationFiltrations is built from KvStackCalibration on every call.
            Dim calibration As New MultiSensorCalibration.KVStackCalibrationFiltrations(KvStackCalibration)
            Return filtrationMillimeters >= calibration.MaxmmAl
        End Function

        Private Function IsFiltrationTooLow(filtration As Double) As Boolean
            Dim filtrationMillimeters As Double = GetFiltrationMillimeters(filtration)
            Dim calibration As New MultiSensorCalibration.KVStackCalibrationFiltrations(KvStackCalibration)
            Return filtrationMillimeters <= calibration.MinmmAl
        End Function

        ''' <summary>
        ''' Uses the same modality-dependent scaling as the reported value, then multiplies by 1000:
        ''' raw 2.5 outside mammography gives 0.0025 and then 2.5 for the mmAl comparison.
        ''' </summary>
        Private Function GetFiltrationMillimeters(filtration As Double) As Double
            Dim correctedFiltration As Double = GetCorrectedFiltration(filtration)
            Dim millimetersPerMeter As Integer = 1000
            Return correctedFiltration * millimetersPerMeter
        End Function

        Private Sub SetFiltrationOutOfRangeError()
            MeasurementWrapper.SetMeasurementResult(
                    ItemTypes.FiltrationIsOutOfRange,
                    Sensors.Multi,
                    True)
            MeasurementWrapper.SetFaultAndAddToErrorDescription(DeviceStrings.MeasurementErrorFiltrationIsOutOfRange)
        End Sub

        ''' <summary>
        ''' Compares the raw kVcalc value, before ×1000 and voltage correction, with both bounds
        ''' inclusive.
        ''' </summary>
        Private Function IsAveragekVOutOfRange(averagekV As Double) As Boolean
            Dim isAverageBelowMinimum As Boolean = averagekV <=
                         KvStackCalibration.MinkV

            Dim isAverageAboveMaximum As Boolean = averagekV >=
                KvStackCalibration.MaxkV

            Return isAverageBelowMinimum Or isAverageAboveMaximum
        End Function


        Private Sub SetAveragekvOutOfRangeError()
            MeasurementWrapper.SetMeasurementResult(
                ItemTypes.AveragekVIsOutOfRange,
                Sensors.Multi, True)
            MeasurementWrapper.SetFaultAndAddToErrorDescription(DeviceStrings.MeasurementErrorAveragekVIsOutOfRange)
        End Sub

        Private Sub CalculateAndSetkVResults()
            CalculatePulseFrequencyResult()
            SetKvWidth()
            SetAverageKv()
            CalculateMultisensorkVWave()
            CalculateMultisensorFftResults()
            SetHvl()
        End Sub

        Private Sub CalculatePulseFrequencyResult()
            ' Dose rate over dose per pulse: 0.01 / 0.0001 = 100. A dose per pulse of 0 gives
            ' Infinity or NaN from Double division rather than an exception.
            PulseRate = _kvResults.DoseRate / _kvResults.DosePerPulse
        End Sub


        Private Sub SetMultisensorFiltration()
            Dim filtration As Double = GetCorrectedFiltration(_kvResults.Filtration)

            MeasurementWrapper.SetMeasurementResult(
                                ItemTypes.Filtration,
                                Sensors.Multi,
                                StandardUnits.Meter,
                                filtration)
        End Sub

        Private Sub SetMultisensorFiltrationEnd()
            Dim endFiltration As Double = GetCorrectedFiltration(_kvEndResults.Filtration)

            MeasurementWrapper.SetMeasurementResult(
                ItemTypes.FiltrationEnd,
                Sensors.Multi,
                StandardUnits.Meter,
                endFiltration)
        End Sub

        ''' <summary>
        ''' Raw filtration is divided by 1000, or by 1,000,000 for mammography with any filter
        ''' material other than Glidcop. In the latter case raw 300 gives 0.0003 m (0.3 mm) instead
        ''' of 0.3 m.
        ''' </summary>
        Private Function GetCorrectedFiltration(rawFiltration As Double) As Double
            Dim correctedFiltration As Double
            Const cmm2meterFactor As Integer = 1000
            Const cmm2microMeterFactor As Integer = 1000000

            correctedFiltration = rawFiltration / cmm2meterFactor
            If KvStackCalibration.Modality = Modality.Mammography Then
                If KvStackCalibration.FilterMaterial <> AnodeFilterMaterial.Glidcop Then
                    correctedFiltration = rawFiltration / cmm2microMeterFactor
                End If
            End If
            Return correctedFiltration
        End Function

        ''' <summary>
        ''' KVWidth is written as reported by kVcalc, in seconds, without correction.
        ''' </summary>
        Private Sub SetKvWidth()
            MeasurementWrapper.SetMeasurementResult(
                                ItemTypes.KVDuration,
                                Sensors.Multi,
                                StandardUnits.Second,
                                _kvResults.KVWidth)
        End Sub

        Private Sub SetAverageKv()
            Dim averageKv As Double = GetCorrectedAverageKv(_kvResults.AveragekV)

            MeasurementWrapper.SetMeasurementResult(
                                ItemTypes.KVAverage,
                                Sensors.Multi,
                                UnitDefinitions.Volt,
                                averageKv)
        End Sub

        Private Sub SetAverageKvEnd()
            Dim averageKvEnd As Double = GetCorrectedAverageKv(_kvEndResults.AveragekV)

            MeasurementWrapper.SetMeasurementResult(
                        ItemTypes.KVAverageEnd,
                        Sensors.Multi,
                        UnitDefinitions.Volt,
                        averageKvEnd)
        End Sub

        ''' <summary>
        ''' Raw average kV is multiplied by 1000 before voltage correction: 70 becomes 70000 V.
        ''' </summary>
        Private Function GetCorrectedAverageKv(rawKVAverage As Object) As Double
            Const kVFromJ2kV As Double = 1000
            Return _corrector.CorrectVoltage(rawKVAverage * kVFromJ2kV)
        End Function

        Private Sub SetHvl()
            ' Takes no argument, so it corrects the raw HVL the corrector was built with in
            ' CreateCorrectorFromRawHvl.
            Dim mySensorHvl = _corrector.CorrectHVL()

            MeasurementWrapper.SetMeasurementResult(
                            ItemTypes.HVL,
                            Sensors.Multi,
                            StandardUnits.Meter,
                            mySensorHvl)
        End Sub

        Private Sub SetHvlEnd()
            ' The end HVL gets the same /1000 as GetRawHvl, then the corrector built from the main
            ' HVL.
            Dim mySensorHvlEnd = _corrector.CorrectHVL(_kvEndResults.HVL / 1000)

            MeasurementWrapper.SetMeasurementResult(
                            ItemTypes.HVLEnd,
                            Sensors.Multi,
                            StandardUnits.Meter,
                            mySensorHvlEnd)
        End Sub

        ''' <summary>
        ''' Hands total dose, corrected rate, dose per pulse, the corrected dose wave and the
        ''' display start in seconds (setting / 10000) to one call.
        ''' </summary>
        Private Sub CalculateMultisensorDoseResults()
            Dim dose As Double = CalculateAgmsTotalDose()
            Dim rate As Double = GetCorrectedAgmsRate(_kvResults.DoseRate)
            Dim dosePerPulse As Double = CalculateDosePerPulse()
            Dim doseWave As Single() = CalculateDoseWave()
            Dim startTimeOriginal As Double = RawConfiguration.DigitizerSettings.PostDisplayStart / 10000

            MeasurementWrapper.SetDoseSensorResults(Sensors.Multi, dose, rate, doseWave, dosePerPulse, startTimeOriginal)
        End Sub

        Private Sub CalculateClampResults()
            ' Dose per mAs is written only when the clamp sensor is relevant.
            Dim clampIsConnected As Boolean = _RawConfiguration.IsSensorRelevant(Sensor.Clamp)

            If clampIsConnected Then
                Dim dosePermAs As Double = CalculateDosePerMas()

                MeasurementWrapper.SetMeasurementResult(
                    ItemTypes.DosePermAs,
                    Sensors.Multi,
                    UnitDefinitions.GrayPerMilliAs,
                    dosePermAs)
            End If
        End Sub

        Private Function GetCorrectedAgmsRate(rawDoseRate As Double) As Double
            Return rawDoseRate / DoseCorrectionFactor
        End Function

        Private Function CalculateAgmsTotalDose() As Double
            Dim dose As Double
            ' Whichever source is used, the dose is divided by DoseCorrectionFactor and then
            ' passed through the corrector.
            If _RealtimeOutputs(RealTimePostProcessorResults.AGMSDose) = 0 Then
                'So far only non-realtime postprocessor moves the RawResults to RealTime result.
                dose = _kvResults.Dose / DoseCorrectionFactor
            Else
                dose = _RealtimeOutputs(RealTimePostProcessorResults.AGMSDose) / DoseCorrectionFactor
            End If
            Return _corrector.CorrectDose(dose)
        End Function

        ''' <summary>
        ''' Exposures with one pulse or fewer report 0 for dose per pulse.
        ''' </summary>
        Private Function CalculateDosePerPulse() As Double
            If IsPulsed Then
                Dim doseperpulse As Double = _kvResults.dosePerPulse / DoseCorrectionFactor
                Return _corrector.CorrectDose(doseperpulse)
            Else
                Return 0
            End If
        End Function

        Private Function CalculateDoseWave() As Single()

            ' Renders with the argument 10 and applies the corrector to the whole wave.
            Dim doseWave As Single() = WaveRenderer.Render(10)
            Return _corrector.CorrectDoseWave(doseWave)

        End Function

        Private Function CalculateDosePerMas() As Double
            Dim dosePermAs As Double = _kvResults.dosePermAs
            Return _corrector.CorrectDose(dosePermAs)
        End Function

        ''' <summary>
        ''' Written only with ShouldIncludeEndResults and a valid end interval. It uses
        ''' DoseCorrectionFactor like the main rate, but no corrector.
        ''' </summary>
        Private Sub CalculateMultisensorDoseRateEndResult()
            If ShouldIncludeEndResults Then
                If Not _hasValidEndInterval Then
                    Return
                End If

                Dim doseRateEnd As Double = GetCorrectedAgmsRate(_kvEndResults.DoseRate)

                MeasurementWrapper.SetDoseRateEndResult(Sensors.Multi, doseRateEnd)
            End If
        End Sub

        ''' <summary>
        ''' Recomputes the configured, unshortened indices to choose the wave bounds. A negative
        ''' configured start uses the integration start, otherwise the trigger start; a configured
        ''' stop below PostSamplesInTriggerWidth uses the trigger stop, otherwise the integration
        ''' stop.
        ''' </summary>
        Private Sub CalculateMultisensorkVWave()
            Dim startTimeSeconds As Double = RawConfiguration.DigitizerSettings.PostkVIntegrationStart / 10000
            Dim stopTimeSeconds As Double = RawConfiguration.DigitizerSettings.PostkVIntegrationStop / 10000
            Dim kVWaveStartIndex = CLng(startTimeSeconds / SampleInterval)
            Dim kVWaveStopIndex = CLng(stopTimeSeconds / SampleInterval)

            Dim startIndex As Long
            If kVWaveStartIndex < 0 Then
                startIndex = _kVIntegrationStartIndex
            Else
                startIndex = TriggerStartIndex
            End If

            Dim stopIndex As Long
            If kVWaveStopIndex < RawConfiguration.DigitizerSettings.PostSamplesInTriggerWidth Then
                stopIndex = TriggerStopIndex
            Else
                stopIndex = _kVIntegrationStopIndex
            End If

            ' Both bounds must be set on the renderer before Render reads them.
            KvWaveRenderer.KVStartIndex = startIndex
            KvWaveRenderer.KVStopIndex = stopIndex

            Dim kvWave As Single() = KvWaveRenderer.Render(RawConfiguration.SensorIndex(Sensor.Multi))

            kvWave = _corrector.CorrectKVWave(kvWave)


            Dim startTimeOriginal As Double = RawConfiguration.DigitizerSettings.PostDisplayStart / 10000

            MeasurementWrapper.SetMeasurementWave(ItemTypes.KVWave, Sensors.Multi, UnitDefinitions.Volt, kvWave, startTimeOriginal)
        End Sub

        ''' <summary>
        ''' Needs a positive sample count from the first FFTkVp call. PPV and pulse repetition
        ''' frequency are then written whatever the second call returns; the other FFT quantities
        ''' are written only when it returns above 0.
        ''' </summary>
        Private Sub CalculateMultisensorFftResults()
            If IsKvIntegrationIntervalValid() Then
                InitializeFftIntegrationInterval()
                Dim fftSampleCount As Integer = CalculateFftSampleCount()

                If fftSampleCount > 0 Then
                    Dim fftSuccess As Integer = CalculateFftSuccess(fftSampleCount)

                    AddPpv()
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
        ''' Same test as IntegrationIntervalIsValid, which the path into here has already passed.
        ''' </summary>
        Private Function IsKvIntegrationIntervalValid() As Boolean
            Return _kVIntegrationStartIndex <> 0 Or _kVIntegrationStopIndex <> 0
        End Function


        Private Sub InitializeFftIntegrationInterval()
            _fftStartIndex = _kVIntegrationStartIndex
            _fftStopIndex = _kVIntegrationStopIndex

            If WasPrePulseDetected Then
                ' With a pre-pulse, the FFT start moves 40 % of the way toward the stop: start 500
                ' with stop -1 gives CLng(0.6 × 500 - 0.4) = CLng(299.6) = 300.
                _fftStartIndex = CLng(0.4 * _fftStopIndex + 0.6 * _fftStartIndex)
            End If

        End Sub

        Private Function CalculateFftSampleCount() As Integer
            SyncLock _NativeCallSyncObject
                Log.Log(LogLevel.Trace, "AgHost::FFTkVp::Begin::" & Environment.TickCount)
                ' First pass without a buffer; its return value is taken as the sample count that
                ' sizes the buffer for the second pass.
                Dim fftSampleCount As Integer = NativeMethods.FFTkVp(_fftStartIndex, _fftStopIndex, Nothing, _fftResults)
                Log.Log(LogLevel.Trace, "AgHost::FFTkVp::End::" & Environment.TickCount)

                Return fftSampleCount
            End SyncLock

        End Function

        Private Function CalculateFftSuccess(fftSampleCount As Integer) As Integer
            ' The buffer has 2 rows × (count/2 + 1) columns: 1024 samples give 2 × 513 Singles,
            ' and CInt rounds 1025/2 = 512.5 to 512.
            Dim fftPadded(1, CInt(fftSampleCount / 2)) As Single
            _fftResults.FFTkVp = 1
            Dim fftSuccess As Integer

            ' The second pass, with the buffer, fills _fftResults; its return is the status the
            ' caller checks.
            SyncLock _NativeCallSyncObject
                Log.Log(LogLevel.Trace, "AgHost::FFTkVp::Begin::" & Environment.TickCount)
                fftSuccess = NativeMethods.FFTkVp(_fftStartIndex, _fftStopIndex, fftPadded, _fftResults)
                Log.Log(LogLevel.Trace, "AgHost::FFTkVp::End::" & Environment.TickCount)

                Return fftSuccess
            End SyncLock
        End Function

        Private Sub AddPpv()
            Const kVfromKV As Integer = 1000
            ' FFT voltages are multiplied by 1000 before voltage correction, as in the other FFT
            ' Add methods.
            Dim ppv As Double = _fftResults.PPV * kVfromKV
            Dim correctedPPV As Double = _corrector.CorrectVoltage(ppv)

            MeasurementWrapper.SetMeasurementResult(
                                  ItemTypes.KVPPV,
                                  Sensors.Multi,
                                  UnitDefinitions.Volt,
                                  correctedPPV)
        End Sub

        Private Sub AddPulseRepititionFrequency()
            ' Reported only for pulsed exposures, in hertz and without correction.
            If IsPulsed Then
                MeasurementWrapper.SetMeasurementResult(
                                      ItemTypes.KVFftPulseRepitionFrequency,
                                      Sensors.Multi,
                                      StandardUnits.Hertz,
                                      _fftResults.PulseRepititionFrequency)
            End If

        End Sub

        Private Sub AddKvp()
            Const kVfromKV As Integer = 1000

            Dim FFTkVp As Double = _fftResults.FFTkVp * kVfromKV
            Dim correctedKvp As Double = _corrector.CorrectVoltage(FFTkVp)

            MeasurementWrapper.SetMeasurementResult(
                                  ItemTypes.KiloVoltPeak,
                                  Sensors.Multi,
                                  UnitDefinitions.Volt,
                                  correctedKvp)
        End Sub

        Private Sub AddAverageKv()
            Const kVfromKV As Integer = 1000

            Dim averageKv As Double = _fftResults.AveragekV * kVfromKV

            Dim correctedAverageKv As Double = _corrector.CorrectVoltage(averageKv)

            MeasurementWrapper.SetMeasurementResult(
                                  ItemTypes.KVFftAveragekV,
                                  Sensors.Multi,
                                  UnitDefinitions.Volt,
                                  correctedAverageKv)
        End Sub

        Private Sub AddZeroToPeakRipple()
            Const kVfromKV As Integer = 1000

            Dim zeroToPeakRipple As Double = _fftResults.ZeroToPeakRipple * kVfromKV

            Dim correctedZeroToPeakRipple As Double = _corrector.CorrectVoltage(zeroToPeakRipple)

            MeasurementWrapper.SetMeasurementResult(
                                  ItemTypes.KVFftZeroToPeakRipple,
                                  Sensors.Multi,
                                  UnitDefinitions.Volt,
                                  correctedZeroToPeakRipple)
        End Sub

        Private Sub AddRmsKvNoise()
            Const kVfromKV As Integer = 1000
            Dim rmsKvNoise As Double = _fftResults.RMSkVNoise * kVfromKV
            Dim correctedRmsKvNoise As Double = _corrector.CorrectVoltage(rmsKvNoise)

            MeasurementWrapper.SetMeasurementResult(
                                  ItemTypes.KVFftRMSkVNoise,
                                  Sensors.Multi,
                                  UnitDefinitions.Volt,
                                  correctedRmsKvNoise)
        End Sub

        Private Sub AddTimeCompressionFactor()
            ' Written as a dimensionless value without correction.
            MeasurementWrapper.SetMeasurementResult(
                                  ItemTypes.KVFftTimeCompressionFactor,
                                  Sensors.Multi,
                                  StandardUnits.Empty,
                                  _fftResults.TimeCompressionFactor)
        End Sub
        Private Sub AddFftPeakRippleFrequency()
            MeasurementWrapper.SetMeasurementResult(
                                  ItemTypes.KVFftPeakRippleFrequency,
                                  Sensors.Multi,
                                  StandardUnits.Hertz,
                                  _fftResults.FFTPeakRippleFrequency)
        End Sub
        Private Sub AddFftErrorFlags(fftSuccess As Integer)
            ' Status -4 maps to too many drop-outs; any other status of 0 or below maps to
            ' insufficient points.
            If fftSuccess = -4 Then
                MeasurementWrapper.SetMeasurementResult(
                                      ItemTypes.KVFftTooManyDropOuts,
                                      Sensors.Multi,
                                      True)
            Else
                MeasurementWrapper.SetMeasurementResult(
                                      ItemTypes.KVFftInsufficientPoints,
                                      Sensors.Multi,
                                      True)
            End If

        End Sub

        ''' <summary>
        ''' Sets both the flag and the fault text; no other multi-sensor result is written on this
        ''' path.
        ''' </summary>
        Private Sub SetSignalIsTooLowError()
            MeasurementWrapper.SetMeasurementResult(
                       ItemTypes.SignalIsTooLow,
                       Sensors.Multi,
                       True)
            MeasurementWrapper.SetFaultAndAddToErrorDescription(
                       DeviceStrings.MeasurementErrorSignalIsTooLow)
        End Sub

    End Class

End Namespace
