' Turns the multi-sensor's digitizer capture into measurement results. AddResults checks relevance
' and range, picks a kV integration window, runs the native kVcalc on it and on a separate end
' interval, then builds a corrector from the main run's raw HVL. From those raw values it writes
' filtration, average kV, HVL, dose, dose rate, dose per mAs, a rendered kV wave and FFT ripple
' values through MeasurementWrapper, and raises fault flags when values fall outside the kV stack
' calibration limits. The controller must set the trigger properties, MainPulseStartIndex,
' WasPrePulseDetected, KvWaveRenderer and NativeCallSyncObject before calling AddResults. Each
' step stores its output in private fields that later steps read, so the call order in
' IntegrateAndCalculateAgmsResults matters.
Imports Obdedex.LogWrapper
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer.Exceptions
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.Devices.Digitizer.MultiSensorCalibration
Imports Talbelia.Devices.My.Resources

Namespace Digitizer.PostProcessing

  Public Class AgmsPostProcessor : Inherits AgmsPostProcessorBase

    Private Shared ReadOnly Log As New Logger("Talbelia.Devices.AgmsPostProcessor")
    ''' <summary>
    ''' Read once when the type is initialized; dividing a time by it turns that time into a sample
    ''' count.
    ''' </summary>
    Private Shared ReadOnly SampleInterval As Double = DigitizerRawConfiguration.SampleInterval


    'Controller inputs
    Public Property TriggerTimeSec() As Double
    ''' <summary>
    ''' Sample indices that bound the trigger interval; MainPulseStartIndex is rebased against
    ''' TriggerStartIndex, and the kV wave render can fall back to these bounds.
    ''' </summary>
    Public Property TriggerStartIndex() As Long
    Public Property TriggerStopIndex() As Long
    Public Property TriggerSampleCount() As Long
    ''' <summary>
    ''' Written by CalculatePulseFrequencyResult as an output rather than read here.
    ''' </summary>
    Public Property PulseRate() As Double
    ''' <summary>
    ''' Its KVStartIndex and KVStopIndex are overwritten right before each Render call in
    ''' CalculateMultisensorkVWave.
    ''' </summary>
    Public Property KvWaveRenderer() As KvWaveRenderer
    'Controller variables
    Public Property NativeCallSyncObject() As Object
    ''' <summary>
    ''' Used only when WasPrePulseDetected is True, where subtracting TriggerStartIndex makes it
    ''' relative to the trigger interval.
    ''' </summary>
    Public Property MainPulseStartIndex() As Integer
    Public Property WasPrePulseDetected() As Boolean

    'Output variables
    'The start and and stop indices of the numerical integration interval
    ' Index is relative to the first sample in the trigger interval. 
    'KV Integration indexes are relative to the start of the trigger interval
    Private _kVIntegrationStartIndex As Long
    Private _kVIntegrationStopIndex As Long
    ''' <summary>
    ''' FFT window; it equals the kV window unless a pre-pulse was detected.
    ''' </summary>
    Private _fftStartIndex As Long
    Private _fftStopIndex As Long
    ''' <summary>
    ''' Filled by kVcalc over the main window; _kvEndResults holds the end-window output, or the
    ''' same object as _kvResults when the end interval is invalid.
    ''' </summary>
    Private _kvResults As KVResults
    Private _kvEndResults As KVResults
    ''' <summary>
    ''' Passed to both FFTkVp calls and then read by the Add* methods.
    ''' </summary>
    Private ReadOnly _fftResults As New FFTkVResults
    ''' <summary>
    ''' Both flags are derived from the kVcalc return code: the signal is valid when the code is
    ''' &gt;= 0, and low-dose mode applies exactly when it is 0.
    ''' </summary>
    Private _kVSignalIsValid As Boolean
    Private _wasMsLowDoseModeUsed As Boolean
    ''' <summary>
    ''' True only when IntegrateMultisensorkVEnd ran kVcalc on its own interval; it gates every end
    ''' result.
    ''' </summary>
    Private _hasValidEndInterval As Boolean

    '
    '       +----------------------------------------------------------------+
    '       +-----                  Public Section                      -----+
    '       +----------------------------------------------------------------+
    '

    'Add results of mulisensor device
    Public Sub AddResults()

      ' For an irrelevant sensor nothing is written.
      If Not IsSensorRelevant() Then
        Exit Sub
      End If
      ' An out-of-range sensor skips integration entirely and leaves reporting to
      ' HandleOutOfRange.
      If SensorStates.IsAgmsOutOfRange() Then
        HandleOutOfRange()
      Else
        AddMultisensorCalibration()
        AddAgmsResults()
      End If
    End Sub

    '
    '       +----------------------------------------------------------------+
    '       +-----                    Private Section                   -----+
    '       +----------------------------------------------------------------+
    '


    Private Sub AddAgmsResults()
      ' A NativeCallToKvCalcFailedException ends processing with a fault; any results already
      ' set before the failure stay in place.
      Try
        TryAddAgmsResults()
      Catch ex As NativeCallToKvCalcFailedException
        'This can happen in a corner case that has been found during the XR100 fw/sw integration tests.
        ' Normally, one of these native calls are not expected to return an error code.
        MeasurementWrapper.SetFaultAndAddToErrorDescription(ex.Message)
      End Try
    End Sub


    ''' <summary>
    ''' A window of (0, 0) counts as no interval, so no native call is made and no result is
    ''' produced.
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
    ''' The stop index is fixed at -1, the same value the short-trigger branch of
    ''' SetIntegrationIntervalWithoutPrePulse uses.
    ''' </summary>
    Private Sub SetIntegrationIntervalForDetectedPrePulse()
      _kVIntegrationStartIndex = _MainPulseStartIndex - TriggerStartIndex
      _kVIntegrationStopIndex = -1
    End Sub

    Private Sub SetIntegrationIntervalWithoutPrePulse()
      ' The settings are divided by 10000 into the time unit of SampleInterval and TriggerTimeSec.
      ' maxkVLimit adds the positive part of the start offset to the size of the negative part of
      ' the stop offset, so it is above zero only when start > 0 or stop < 0.
      Dim postkVStart = RawConfiguration.DigitizerSettings.PostkVIntegrationStart / 10000
      Dim postkVStop = RawConfiguration.DigitizerSettings.PostkVIntegrationStop / 10000
      Dim maxkVLimit = Math.Max(postkVStart, 0) - Math.Min(postkVStop, 0)
      ' Assigning a Double to a Long rounds to the nearest integer, and exact halves go to the
      ' even value.
      _kVIntegrationStartIndex = postkVStart / SampleInterval 'samples
      _kVIntegrationStopIndex = postkVStop / SampleInterval 'samples

      If maxkVLimit > 0 Then
        ' Triggers shorter than 25 ms drop the configured offsets and use start 0, stop -1.
        If TriggerTimeSec < 0.025 Then '25 ms
          _kVIntegrationStartIndex = 0
          _kVIntegrationStopIndex = -1
        Else
          ' Example: start 0.01 and stop -0.02 give maxkVLimit 0.03. A 0.03 s trigger then gives
          ' TPS 0.5, so a start index of 100 becomes 50 and a stop index of -200 becomes -100.
          ' When the trigger lasts at least twice maxkVLimit, TPS >= 1 and the indices stay as
          ' configured.
          Dim TPS As Double = TriggerTimeSec / (2 * maxkVLimit)
          If TPS < 1 Then
            If _kVIntegrationStartIndex > 0 Then
              _kVIntegrationStartIndex = CInt(_kVIntegrationStartIndex * TPS)
            End If
            If _kVIntegrationStopIndex < 0 Then
              ' Math.Min keeps the scaled stop at -1 or below, so a small negative stop cannot
              ' round up to 0.
              _kVIntegrationStopIndex = Math.Min(CInt(_kVIntegrationStopIndex * TPS), -1)
            End If
          End If
        End If
      End If
    End Sub

    Private Function IntegrationIntervalIsValid() As Boolean
      ' Only both indices being zero is invalid; any other pair, including 0 and -1, is accepted.
      ' IsKvIntegrationIntervalValid applies the same test.
      Return Not (_kVIntegrationStartIndex = 0 And _kVIntegrationStopIndex = 0)
    End Function

    Private Sub IntegrateAndCalculateAgmsResults()
      ' Both kVcalc runs come first, and the corrector is built from the main run's raw HVL before
      ' any end result is corrected. End results are computed before the branch, even when the
      ' signal is invalid. A negative code ends with the too-low fault, zero takes the low-dose
      ' path, and a positive code takes the full kV path.
      IntegrateMultisensorkV()
      IntegrateMultisensorkVEnd()
      CreateCorrectorFromRawHvl()
      CalculatekvEndResults()
      If Not _kVSignalIsValid And Not _wasMsLowDoseModeUsed Then
        SetSignalIsTooLowError()
      ElseIf _wasMsLowDoseModeUsed Then
        CalculateResultsForLowDoseMode()
      Else
        CalculateKvResults()
      End If
    End Sub

    Private Sub CalculateResultsForLowDoseMode()
      ' The HVL-based corrector is replaced by one built from 0. Only dose and clamp values are
      ' reported alongside the low-dose fault; no main-window kV, filtration, HVL or FFT results
      ' are set.
      CreateCorrector(0)
      SetFlagFor_LowDoseModeWasUsed()
      CalculateMultisensorDoseResults()
      CalculateClampResults()
    End Sub

    Private Sub SetFlagFor_LowDoseModeWasUsed()
      MeasurementWrapper.SetMeasurementResult(ItemTypes.WasLowDoseModeUsed, Sensors.Multi, True)
      MeasurementWrapper.SetFaultAndAddToErrorDescription(DeviceStrings.MeasurementErrorWasLowDoseModeUsed)
    End Sub

    Private Sub CalculateKvResults()
      ' Filtration and average kV are checked independently. kV-derived results need average kV in
      ' range and filtration not too high, so a too-low filtration still yields them while raising
      ' the filtration fault. Dose, end dose rate and clamp results are written when both checks
      ' pass, or despite a failure only when an AGMS plus is connected.
      Dim filtrationIsOutOfRange = IsFiltrationOutOfRange(_kvResults.Filtration)
      Dim averagekVIsOutOfRange = IsAveragekVOutOfRange(_kvResults.AveragekV)
      If filtrationIsOutOfRange Then
        SetFiltrationOutOfRangeError()
      Else
        SetMultisensorFiltration()
      End If
      If averagekVIsOutOfRange Then
        SetAveragekvOutOfRangeError()
      ElseIf Not IsFiltrationTooHigh(_kvResults.Filtration) Then
        CalculateAndSetkVResults()
      End If

      If filtrationIsOutOfRange OrElse averagekVIsOutOfRange Then
        If RawConfiguration.IsAgmsPlusConnected Then
          CalculateMultisensorDoseResults()
          CalculateMultisensorDoseRateEndResult()
          CalculateClampResults()
        End If
      Else
        CalculateMultisensorDoseResults()
        CalculateMultisensorDoseRateEndResult()
        CalculateClampResults()
      End If
    End Sub

    Private Sub CreateCorrectorFromRawHvl()
      Dim rawHvl As Double = GetRawHvl()
      CreateCorrector(rawHvl)
    End Sub

    Private Function GetRawHvl() As Double
      ' The raw HVL is divided by 1000 before the corrector is built; SetHvlEnd applies the same
      ' scaling to the end HVL.
      Return _kvResults.HVL / 1000
    End Function

    Private Sub CalculatekvEndResults()
      ' End average kV and end HVL need the same conditions as the main ones: average in range and
      ' filtration not too high. End filtration only needs filtration in range.
      If _hasValidEndInterval Then
        Dim isFiltrationOutOfRange = Me.IsFiltrationOutOfRange(_kvEndResults.Filtration)
        If Not IsAveragekVOutOfRange(_kvEndResults.AveragekV) And Not IsFiltrationTooHigh(_kvEndResults.Filtration) Then
          SetAverageKvEnd()
          SetHvlEnd()
        End If
        If Not isFiltrationOutOfRange Then
          SetMultisensorFiltrationEnd()
        End If
      End If
    End Sub

    Private Sub IntegrateMultisensorkV()
      Dim errorCode As Integer

      ' A new KVResults is created on every call, and kVcalc's output is read back from _kvResults
      ' afterwards.
      _kvResults = New KVResults()
      _wasMsLowDoseModeUsed = False
      SyncLock _NativeCallSyncObject
        Log.Log(LogLevel.Debug, "AgHost::kVcalc::Begin::" & Environment.TickCount)
        errorCode = NativeMethods.kVcalc(_kVIntegrationStartIndex, _kVIntegrationStopIndex, _kvResults)
        Log.Log(LogLevel.Debug, "AgHost::kVcalc::End::" & Environment.TickCount)
      End SyncLock
      _kVSignalIsValid = (errorCode >= 0)
      _wasMsLowDoseModeUsed = (errorCode = 0)

      ' A positive code at or above this calibration entry also raises the iterations-at-limit
      ' flag; the results are still used.
      If _kVSignalIsValid AndAlso errorCode >= RawConfiguration.kVCalibration.BaseArray(36, 0) Then
        MeasurementWrapper.SetMeasurementResult(ItemTypes.KVIterationsReachedMaxLimit, Sensors.Multi, True)
      End If
    End Sub

    Private Sub IntegrateMultisensorkVEnd()
      ' The return code of this kVcalc call is not checked. When the interval is invalid, the end
      ' results point at the main results and _hasValidEndInterval is False, so no end value is
      ' written.
      Dim interval = EndResultsIntervalCalculator.Calculate()
      If interval.IsValid Then
        SyncLock _NativeCallSyncObject
          Dim startSampleShift As Integer = interval.StartSampleShift
          Dim stopSampleShift As Integer = interval.StopSampleShift
          Dim kVResults As New KVResults()
          Log.Log(LogLevel.Debug, "AgHost::kVcalc::Begin::" & Environment.TickCount)
          NativeMethods.kVcalc(startSampleShift, stopSampleShift, kVResults)
          Log.Log(LogLevel.Debug, "AgHost::kVcalc::End::" & Environment.TickCount)
          _kvEndResults = kVResults
          _hasValidEndInterval = True
        End SyncLock
      Else
        _kvEndResults = _kvResults
        _hasValidEndInterval = False
      End If
    End Sub

    '
    '       +--------------------------------------------------------------------------+
    '       +-----Common Functions between Agms and EndResults Integrations     -----+
    '       +--------------------------------------------------------------------------+
    '
    Private Function IsFiltrationOutOfRange(filtration As Double) As Boolean
      ' Or evaluates both checks, and each check builds its own KVStackCalibrationFiltrations from
      ' the stack calibration.
      Return IsFiltrationTooHigh(filtration) Or IsFiltrationTooLow(filtration)
    End Function

    Private Function IsFiltrationTooHigh(filtration As Double) As Boolean
      Dim filtrationmm As Double = GetFiltrationMillimeters(filtration)
      Dim filtrations = New KVStackCalibrationFiltrations(KvStackCalibration)
      ' Both limits count as out of range: a value equal to MaxmmAl is too high, and one equal to
      ' MinmmAl is too low.
      Return filtrationmm >= filtrations.MaxmmAl
    End Function

    Private Function IsFiltrationTooLow(filtration As Double) As Boolean
      Dim filtrationmm As Double = GetFiltrationMillimeters(filtration)
      Dim filtrations = New KVStackCalibrationFiltrations(KvStackCalibration)
      Return filtrationmm <= filtrations.MinmmAl
    End Function

    Private Function GetFiltrationMillimeters(filtration As Double) As Double
      ' Corrected filtration in meters times 1000 gives millimetres, which are compared with
      ' MaxmmAl and MinmmAl.
      Return GetCorrectedFiltration(filtration) * 1000.0
    End Function

    Private Sub SetFiltrationOutOfRangeError()
      MeasurementWrapper.SetMeasurementResult(ItemTypes.FiltrationIsOutOfRange, Sensors.Multi, True)
      MeasurementWrapper.SetFaultAndAddToErrorDescription(DeviceStrings.MeasurementErrorFiltrationIsOutOfRange)
    End Sub

    Private Function IsAveragekVOutOfRange(averagekV As Double) As Boolean
      ' Reaching MinkV or MaxkV exactly already counts as out of range.
      Dim isAverageBelowMinimum As Boolean = averagekV <= KvStackCalibration.MinkV
      Dim isAverageAboveMaximum As Boolean = averagekV >= KvStackCalibration.MaxkV
      Return isAverageBelowMinimum Or isAverageAboveMaximum
    End Function

    Private Sub SetAveragekvOutOfRangeError()
      MeasurementWrapper.SetMeasurementResult(ItemTypes.AveragekVIsOutOfRange, Sensors.Multi, True)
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
      ' Dose rate over dose per pulse; the result goes to the PulseRate property, not to
      ' MeasurementWrapper.
      PulseRate = _kvResults.DoseRate / _kvResults.DosePerPulse
    End Sub

    Private Sub SetMultisensorFiltration()
      Dim filtration As Double = GetCorrectedFiltration(_kvResults.Filtration)
      MeasurementWrapper.SetMeasurementResult(ItemTypes.Filtration, Sensors.Multi, StandardUnits.Meter, filtration)
    End Sub

    Private Sub SetMultisensorFiltrationEnd()
      Dim filtration As Double = GetCorrectedFiltration(_kvEndResults.Filtration)
      MeasurementWrapper.SetMeasurementResult(ItemTypes.FiltrationEnd, Sensors.Multi, StandardUnits.Meter, filtration)
    End Sub

    Private Function GetCorrectedFiltration(rawFiltration As Double) As Double
      ' A raw value of 2500 becomes 2.5 here, or 0.0025 when the modality is AGQA and the filter
      ' material is not APC.
      Dim filtration = rawFiltration / 1000
      'Filtration formatting for AGQA machine, mm to cm to m, US Conventional .
      If ((KvStackCalibration.Modality = Modality.AGQA) AndAlso (KvStackCalibration.FilterMaterial <> AnodeFilterMaterial.APC)) Then
        filtration = rawFiltration / 1000000
      End If
      Return filtration
    End Function

    Private Sub SetKvWidth()
      MeasurementWrapper.SetMeasurementResult(ItemTypes.KVDuration, Sensors.Multi, StandardUnits.Second, _kvResults.kVWidth)
    End Sub

    Private Sub SetAverageKv()
      Dim averageKV As Double = GetCorrectedAverageKv(_kvResults.AveragekV)
      MeasurementWrapper.SetMeasurementResult(ItemTypes.KVAverage, Sensors.Multi, UnitDefinitions.Volt, averageKV)
    End Sub

    Private Sub SetAverageKvEnd()
      Dim averageKV As Double = GetCorrectedAverageKv(_kvEndResults.AveragekV)
      MeasurementWrapper.SetMeasurementResult(ItemTypes.KVAverageEnd, Sensors.Multi, UnitDefinitions.Volt, averageKV)
    End Sub

    Private Function GetCorrectedAverageKv(rawKVAverage As Object) As Double
      ' The parameter is an Object, so the multiplication is resolved at run time. The raw kV is
      ' scaled by 1000 to volts before correction.
      Return Corrector.CorrectVoltage(rawKVAverage * 1000.0)
    End Function

    Private Sub SetHvl()
      ' No HVL is passed here, unlike SetHvlEnd.
      Dim HvlStack As Double = Corrector.CorrectHVL()
      MeasurementWrapper.SetMeasurementResult(ItemTypes.HVL, Sensors.Multi, StandardUnits.Meter, HvlStack)
    End Sub

    Private Sub SetHvlEnd()
      Dim HvlEnd As Double = Corrector.CorrectHVL(_kvEndResults.HVL / 1000.0)
      MeasurementWrapper.SetMeasurementResult(ItemTypes.HVLEnd, Sensors.Multi, StandardUnits.Meter, HvlEnd)
    End Sub

    Private Sub CalculateMultisensorDoseResults()
      Dim totalDose As Double = CalculateAgmsTotalDose()
      Dim doseRate As Double = GetCorrectedAgmsRate(_kvResults.DoseRate)
      Dim dosePerPulse As Double = CalculateDosePerPulse()
      Dim doseWave() As Single = CalculateDoseWave()
      ' PostDisplayStart is scaled by 1/10000 like the integration offsets and is passed as the
      ' wave's display start.
      Dim dispStart As Double = RawConfiguration.DigitizerSettings.PostDisplayStart / 10000

      MeasurementWrapper.SetDoseSensorResults(Sensors.Multi, totalDose, doseRate, doseWave, dosePerPulse, dispStart)
    End Sub

    Private Sub CalculateClampResults()
      ' Dose per mAs is written only when the clamp sensor is relevant.
      If RawConfiguration.IsSensorRelevant(Sensor.EIN_Clamp) Then
        Dim dosePerMAs As Double = CalculateDosePerMas()
        MeasurementWrapper.SetMeasurementResult(ItemTypes.DosePermAs, Sensors.Multi, UnitDefinitions.GrayPerMilliAs, dosePerMAs)
      End If
    End Sub

    Private Function GetCorrectedAgmsRate(rawDoseRate As Double) As Double
      Return rawDoseRate / 1000
    End Function

    Protected Overrides Function CalculateAgmsTotalDose() As Double
      Dim totalDoseInMilligray As Double
      ' A non-zero real-time AGMS dose takes precedence, and only an exact zero falls back to the
      ' kVcalc dose. Either value is divided by 1000 before CorrectDose.
      If RealtimeOutputs(RealTimePostProcessorResults.AGMSDose) = 0 Then
        totalDoseInMilligray = _kvResults.Dose / 1000.0
      Else
        totalDoseInMilligray = RealtimeOutputs(RealTimePostProcessorResults.AGMSDose) / 1000.0
      End If
      Return Corrector.CorrectDose(totalDoseInMilligray)
    End Function

    Protected Overrides Function CalculateDosePerPulse() As Double
      ' Non-pulsed exposures report a dose per pulse of 0.
      If IsPulsed Then
        Dim dosePerPulseInMilligray As Double = _kvResults.DosePerPulse / 1000.0
        Return Corrector.CorrectDose(dosePerPulseInMilligray)
      Else
        Return 0.0
      End If
    End Function

    Private Function CalculateDosePerMas() As Double
      Dim dosePerMilliAs As Double = _kvResults.DosePermAs
      Return Corrector.CorrectDose(dosePerMilliAs)
    End Function

    Private Sub CalculateMultisensorDoseRateEndResult()
      ' The end dose rate is written only when the end interval got its own kVcalc run.
      If _hasValidEndInterval Then
        Dim doseRate = GetCorrectedAgmsRate(_kvEndResults.DoseRate)
        MeasurementWrapper.SetDoseRateEndResult(Sensors.Multi, doseRate)
      End If
    End Sub

    '
    '       +--------------------------------------------------------------------------+
    '       +-----                 kV Results & FFT Results                       -----+
    '       +--------------------------------------------------------------------------+
    '
    Private Sub CalculateMultisensorkVWave()

      'Calculate where the kVWave interval starts based on postkVIntegrationStart
      Dim postkVIntegrationStartForKvWaveRendering As Double = RawConfiguration.DigitizerSettings.PostkVIntegrationStart / 10000
      Dim postkVIntegrationStopForKvWaveRendering As Double = RawConfiguration.DigitizerSettings.PostkVIntegrationStop / 10000

      ' The configured offsets are turned into indices only to choose the render bounds. A
      ' negative start offset renders from the integration start index, and any other start
      ' renders from TriggerStartIndex. A stop index below PostSamplesInTriggerWidth renders up to
      ' TriggerStopIndex, and any other stop renders up to the integration stop index.
      Dim kVIntegrationStartIndexForKvWave As Long = postkVIntegrationStartForKvWaveRendering / SampleInterval
      Dim kVIntegrationStopIndexForKvWave As Long = postkVIntegrationStopForKvWaveRendering / SampleInterval

      Dim kVRenderStartIndex As Long
      If kVIntegrationStartIndexForKvWave < 0 Then
        kVRenderStartIndex = _kVIntegrationStartIndex
      Else
        kVRenderStartIndex = TriggerStartIndex
      End If

      Dim kVRenderStopIndex As Long
      If kVIntegrationStopIndexForKvWave < RawConfiguration.DigitizerSettings.PostSamplesInTriggerWidth Then
        kVRenderStopIndex = TriggerStopIndex
      Else
        kVRenderStopIndex = _kVIntegrationStopIndex
      End If
      ' The renderer's bounds are set just before Render, which is given the multi-sensor's
      ' channel index; the wave is then corrected in volts.
      KvWaveRenderer.KVStartIndex = kVRenderStartIndex
      KvWaveRenderer.KVStopIndex = kVRenderStopIndex
      Dim kVWave() As Single = KvWaveRenderer.Render(RawConfiguration.SensorIndex(Sensor.Multi))

      kVWave = Corrector.CorrectKVWave(kVWave)
      Dim dispStart As Double = RawConfiguration.DigitizerSettings.PostDisplayStart / 10000

      MeasurementWrapper.SetMeasurementWave(ItemTypes.KVWave, Sensors.Multi, UnitDefinitions.Volt, kVWave, dispStart)
    End Sub

    Private Sub CalculateMultisensorFftResults()
      ' The FFT runs only when the kV window is not (0, 0). PPV and pulse repetition frequency are
      ' written whenever the sample count is positive. The remaining FFT values need a positive
      ' success code; otherwise only an error flag is set.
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

    Private Function IsKvIntegrationIntervalValid() As Boolean
      Return _kVIntegrationStartIndex <> 0 Or _kVIntegrationStopIndex <> 0
    End Function

    Private Sub InitializeFftIntegrationInterval()
      _fftStartIndex = _kVIntegrationStartIndex
      _fftStopIndex = _kVIntegrationStopIndex
      If WasPrePulseDetected Then
        ' With a pre-pulse the stop is -1, so a start of 500 becomes 0.4 × -1 + 0.6 × 500 = 299.6,
        ' which is rounded to 300 on assignment to Long.
        _fftStartIndex = 0.4 * _fftStopIndex + 0.6 * _fftStartIndex
      End If
    End Sub

    Private Function CalculateFftSampleCount() As Integer
      Dim fftSampleCount As Integer
      SyncLock _NativeCallSyncObject
        Log.Log(LogLevel.Debug, "AgHost::FFTkVp::Begin::" & Environment.TickCount)
        ' The first call passes Nothing as the wave buffer, and its return value is used as the
        ' sample count that sizes the buffer for the second call.
        fftSampleCount = NativeMethods.FFTkVp(_fftStartIndex, _fftStopIndex, Nothing, _fftResults)
        Log.Log(LogLevel.Debug, "AgHost::FFTkVp::End::" & Environment.TickCount)
      End SyncLock

      Return fftSampleCount
    End Function


    Private Function CalculateFftSuccess(fftSampleCount As Integer) As Integer
      Dim fftSuccess As Integer
      ' The bounds give 2 rows and CInt(count / 2) + 1 columns, so 1000 samples yield a 2 × 501
      ' array.
      Dim kvWave(1, CInt(fftSampleCount / 2)) As Single

      ' FFTkVp in the shared results object is set to 1.0 before the second native call.
      _fftResults.FFTkVp = 1.0
      SyncLock _NativeCallSyncObject
        Log.Log(LogLevel.Debug, "AgHost::FFTkVp::Begin::" & Environment.TickCount)
        fftSuccess = NativeMethods.FFTkVp(_fftStartIndex, _fftStopIndex, kvWave, _fftResults)
        Log.Log(LogLevel.Debug, "AgHost::FFTkVp::End::" & Environment.TickCount)
      End SyncLock
      Return fftSuccess
    End Function

    Private Sub AddPpv()
      Dim ppvInVolt = _fftResults.PPV * 1000.0
      ppvInVolt = Corrector.CorrectVoltage(ppvInVolt)
      MeasurementWrapper.SetMeasurementResult(ItemTypes.KVPPV, Sensors.Multi, UnitDefinitions.Volt, ppvInVolt)
    End Sub

    Private Sub AddPulseRepititionFrequency()
      If IsPulsed Then
        MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftPulseRepitionFrequency, Sensors.Multi, StandardUnits.Hertz, _fftResults.PulseRepititionFrequency)
      End If
    End Sub

    Private Sub AddKvp()
      Dim kvpInVolt As Double = _fftResults.FFTkVp * 1000.0
      kvpInVolt = Corrector.CorrectVoltage(kvpInVolt)
      MeasurementWrapper.SetMeasurementResult(ItemTypes.KiloVoltPeak, Sensors.Multi, UnitDefinitions.Volt, kvpInVolt)
    End Sub

    Private Sub AddAverageKv()
      Dim avgKVinVolt As Double = _fftResults.AveragekV * 1000.0
      avgKVinVolt = Corrector.CorrectVoltage(avgKVinVolt)
      MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftAveragekV, Sensors.Multi, UnitDefinitions.Volt, avgKVinVolt)
    End Sub

    Private Sub AddZeroToPeakRipple()
      Dim zeroToPeakRippleInVolt As Double = _fftResults.ZeroToPeakRipple * 1000.0
      zeroToPeakRippleInVolt = Corrector.CorrectVoltage(zeroToPeakRippleInVolt)
      MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftZeroToPeakRipple, Sensors.Multi, UnitDefinitions.Volt, zeroToPeakRippleInVolt)
    End Sub

    Private Sub AddRmsKvNoise()
      Dim rmsKVnoiseInVolt As Double = _fftResults.RMSkVNoise * 1000.0
      rmsKVnoiseInVolt = Corrector.CorrectVoltage(rmsKVnoiseInVolt)
      MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftRMSkVNoise, Sensors.Multi, UnitDefinitions.Volt, rmsKVnoiseInVolt)
    End Sub

    Private Sub AddTimeCompressionFactor()
      MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftTimeCompressionFactor, Sensors.Multi, StandardUnits.Empty, _fftResults.TimeCompressionFactor)
    End Sub

    Private Sub AddFftPeakRippleFrequency()
      MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftPeakRippleFrequency, Sensors.Multi, StandardUnits.Hertz, _fftResults.FFTPeakRippleFrequency)
    End Sub

    Private Sub AddFftErrorFlags(fftSuccess As Integer)
      ' A code of -4 sets the drop-out flag; any other non-positive code sets the
      ' insufficient-points flag.
      If fftSuccess = -4 Then
        MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftTooManyDropOuts, Sensors.Multi, True)
      Else
        MeasurementWrapper.SetMeasurementResult(ItemTypes.KVFftInsufficientPoints, Sensors.Multi, True)
      End If
    End Sub

    Private Sub SetSignalIsTooLowError()
      ' The flag is set first and then the fault is added; no kV, dose or FFT results follow on
      ' this path.
      MeasurementWrapper.SetMeasurementResult(ItemTypes.SignalIsTooLow, Sensors.Multi, True)
      MeasurementWrapper.SetFaultAndAddToErrorDescription(DeviceStrings.MeasurementErrorSignalIsTooLow)
    End Sub

  End Class
End Namespace
