' Turns raw realtime digitizer values into results on a SingleMeasurement. Convert first corrects
' the raw values (using the rapid-mode flag, trigger start index, sample interval and kV
' calibration), then writes each sensor's results through a MeasurementWrapper. Each sensor helper
' sets values when the configuration marks that sensor relevant and otherwise removes its items.
' ConvertAsync runs Convert on a thread-pool task, and WaitOnConversion blocks until that task
' ends. The multisensor correction may be replaced from another thread, so its getter, setter and
' its use in AddAgmsResults all lock on the instance.
Option Explicit On
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer.MultiSensorCalibration
Imports Talbelia.Devices.Digitizer.PostProcessing


Namespace Digitizer
Public Class RealtimeValuesToMeasurementConverter
  Private Shared ReadOnly Log As New Logger("Talbelia.Devices.RealtimeMeasurementConverter")

  Private ReadOnly _configuration As DigitizerRawConfiguration
  ''' <summary>
  ''' All AGMS results are filed under this one Multi sensor type, which keeps them apart from the
  ''' DoseDiode and IonChamber dose items.
  ''' </summary>
  Private ReadOnly _sensorTypeMulti As SensorType = Sensors.Multi
  ''' <summary>
  ''' Replaced at the start of each conversion; every Add helper writes through it, so it must be
  ''' set before they run.
  ''' </summary>
  Private _wrapper As MeasurementWrapper
  ''' <summary>
  ''' Starts as the identity correction, so AddAgmsResults has a correction object even if the
  ''' setter is never called.
  ''' </summary>
  Private _multiSensorCorrection As IMultisensorCorrectionBase = IdentityMultisensorCorrection.CreateIdentity()
  ''' <summary>
  ''' Stays Nothing until the first ConvertAsync call that finds the converter idle.
  ''' </summary>
  Private _conversionTask As Task


  Public Sub New(configuration As DigitizerRawConfiguration)
    If configuration Is Nothing Then
      Throw New ArgumentNullException("configuration")
    End If
    _configuration = configuration
  End Sub


  Public ReadOnly Property IsBusy As Boolean
    Get
      ' A faulted or cancelled task counts as completed, so IsBusy turns False once the task ends,
      ' however it ended.
      Return _conversionTask Is Nothing = False AndAlso _conversionTask.IsCompleted = False
    End Get
  End Property


  Public Property MultiSensorCorrection As IMultisensorCorrectionBase
    Get
      ' Shares the instance lock with AddAgmsResults, so a replacement cannot happen between the
      ' four corrections of one conversion.
      SyncLock Me
        Return _multiSensorCorrection
      End SyncLock
    End Get
    Set
      SyncLock Me
        _multiSensorCorrection = Value
      End SyncLock
    End Set
  End Property

  ''' <summary>
  ''' Waits in 500 ms slices and logs a warning each time a slice expires. For example, a 1.2 s
  ''' conversion logs loops 1 and 2, and the third Wait returns. If the task faults, Wait throws an
  ''' AggregateException to the caller.
  ''' </summary>
  Friend Sub WaitOnConversion()
    Dim counter As Integer = 0
    While IsBusy
      counter += 1
      If _conversionTask.Wait(500) = False Then
        Log.Log(LogLevel.Warn, "Waited longer than wait time for end of conversion. Loop # {0}.", counter)
      End If
    End While
  End Sub

  Friend Sub ConvertAsync(realtimeRawValues As RealtimeValuesRaw,
                          triggerStartIndex As Integer,
                          pulseCount As Integer,
                          aglsReadingsCache As AglsReadingsCache,
                          measurement As SingleMeasurement)

    ' While a conversion is running, the call is ignored without an error, and the null check is
    ' skipped.
    If IsBusy = False Then
      If measurement Is Nothing Then Throw New ArgumentNullException(NameOf(measurement))
      ' Any exception thrown by Convert is stored in the task and only surfaces through
      ' WaitOnConversion.
      _conversionTask = Task.Run(Sub() Convert(realtimeRawValues, triggerStartIndex, pulseCount, aglsReadingsCache, measurement))
    End If
  End Sub

  Friend Sub Convert(realtimeRawValues As RealtimeValuesRaw,
                     triggerStartIndex As Integer,
                     pulseCount As Integer,
                     aglsReadingsCache As AglsReadingsCache,
                     measurement As SingleMeasurement)
    If measurement Is Nothing Then Throw New ArgumentNullException(NameOf(measurement))

    Dim realtime As IRealtimeValues
    ' Sensor results are read from the corrected values, so correction must run before
    ' UpdateMeasurement.
    realtime = CorrectRealtimeValues(realtimeRawValues, triggerStartIndex)
    UpdateMeasurement(measurement, realtime, pulseCount, aglsReadingsCache)
  End Sub

  Private Function CorrectRealtimeValues(realtimeRawValues As RealtimeValuesRaw, triggerStartIndex As Integer) As IRealtimeValues
    Return RealtimeValuesCorrected.FromRawValues(
      realtimeRawValues,
      IsRapidModeActive(),
      triggerStartIndex,
      DigitizerRawConfiguration.SampleInterval,
      _configuration.kVCalibration)
  End Function

  Private Function IsRapidModeActive() As Boolean
    ' Only a value of exactly 1 means rapid mode; 0 or any other value is treated as normal mode.
    Return _configuration.DigitizerSettings.ZeroMaxRefineBlocks = 1
  End Function

  Private Sub UpdateMeasurement(measurement As SingleMeasurement, realtime As IRealtimeValues, pulseCount As Integer, aglsReadingsCache As AglsReadingsCache)
    _wrapper = New MeasurementWrapper(measurement)

    ' Because each helper either sets or removes its items, a measurement carried over from
    ' another configuration loses results for sensors that are no longer relevant.
    AddDurationIfDigitizerPresent(realtime.Duration)
    AddLuminanceResultsIfPresent(aglsReadingsCache)
    AddIlluminanceResultsIfPresent(aglsReadingsCache)
    AddDAPCheckPlusResultsIfPresent(realtime.DAPCheckPlusRate, realtime.DAPCheckPlusDap)
    AddDoseDiodeResultsIfPresent(realtime.DoseDiodeRate, realtime.DoseDiodeDose)
    AddIonChamberResultsIfPresent(realtime.IonChamberRate, realtime.IonChamberDose)
    ' The DAP chamber reuses the ion chamber's rate and dose as its DAP rate and DAP.
    AddDAPChamberResultsIfPresent(realtime.IonChamberRate, realtime.IonChamberDose)
    AddClampResultsIfPresent(realtime.MaCurrentRate, realtime.MaCurrent)
    AddAgmsResultsIfPresent(realtime.KvAverage, realtime.Filtration, realtime.HVL, realtime.AgmsDose, realtime.AgmsRate)
    ' The pulse count is set regardless of which sensors are relevant.
    AddPulseCount(pulseCount)
  End Sub

  Private Sub AddDurationIfDigitizerPresent(durationSeconds As Double)
    If _configuration.IsSensorRelevant(Sensor.Digitizer) Then
      _wrapper.SetMeasurementResult(ItemTypes.Duration, Sensors.Digitizer, StandardUnits.Second, durationSeconds)
    Else
        _wrapper.RemoveIfPresent(ItemTypes.Duration)
    End If
  End Sub

  Private Sub AddLuminanceResultsIfPresent(aglsReadingsCache As AglsReadingsCache)
      If _configuration.IsSensorRelevant(Sensor.Light) Then
          Dim avgLightRate As Double = GetLightRate(aglsReadingsCache)
          _wrapper.SetMeasurementResult(ItemTypes.LuminanceRate, Sensors.Light, UnitDefinitions.CandelaPerSquareMeter, avgLightRate)
      Else
          _wrapper.RemoveIfPresent(ItemTypes.LuminanceRate)
      End If
  End Sub

  Private Shared Function GetLightRate(aglsReadingsCache As AglsReadingsCache) As Double
    Dim avgLightRate As Double = aglsReadingsCache.GetFinalReading()
    ' Readings below 0.017 are reported as 0. For example, 0.01 becomes 0, 0.017 is kept, and
    ' negative readings become 0.
    If avgLightRate < 0.017 Then avgLightRate = 0
    Return avgLightRate
  End Function

  Private Sub AddIlluminanceResultsIfPresent(aglsReadingsCache As AglsReadingsCache)
      If _configuration.IsSensorRelevant(Sensor.Illuminance) Then
          ' Uses the same cached reading as luminance, but reports it in lux, still under the
          ' Light sensor type.
          Dim avgLightRate As Double = GetLightRate(aglsReadingsCache)
          _wrapper.SetMeasurementResult(ItemTypes.IlluminanceRate, Sensors.Light, StandardUnits.Lux, avgLightRate)
      Else
          _wrapper.RemoveIfPresent(ItemTypes.IlluminanceRate)
      End If
  End Sub

  Private Sub AddDAPCheckPlusResultsIfPresent(dapCheckPlusRate As Double, dapCheckPlusDap As Double)
    If _configuration.IsSensorRelevant(Sensor.DAPCheckPlus) Then
      _wrapper.SetMeasurementResult(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, UnitDefinitions.GraySquareMeterPerSecond, dapCheckPlusRate)
      _wrapper.SetMeasurementResult(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, UnitDefinitions.GraySquareMeter, dapCheckPlusDap)
    Else
      ' Removal is limited to the DAPCheckPlus sensor, so DAP items written by the DAP chamber
      ' stay in place.
      _wrapper.RemoveIfPresent(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus)
      _wrapper.RemoveIfPresent(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus)
    End If
  End Sub

  Private Sub AddDoseDiodeResultsIfPresent(doseDiodeRate As Double, doseDiodeDose As Double)
    If _configuration.IsSensorRelevant(Sensor.DoseDiode) Then
      ' Dose items are told apart by sensor type, so the diode, ion chamber and AGMS results can
      ' sit side by side.
      _wrapper.SetMeasurementResult(ItemTypes.Dose, Sensors.DoseDiode, StandardUnits.Gray, doseDiodeDose)
      _wrapper.SetMeasurementResult(ItemTypes.DoseRate, Sensors.DoseDiode, StandardUnits.GrayPerSecond, doseDiodeRate)
    Else
      _wrapper.RemoveIfPresent(ItemTypes.Dose, Sensors.DoseDiode)
      _wrapper.RemoveIfPresent(ItemTypes.DoseRate, Sensors.DoseDiode)
    End If
  End Sub

  Private Sub AddIonChamberResultsIfPresent(ionChamberRate As Double, ionChamberDose As Double)
    If _configuration.IsSensorRelevant(Sensor.IonChamber) Then
      _wrapper.SetMeasurementResult(ItemTypes.Dose, Sensors.IonChamber, StandardUnits.Gray, ionChamberDose)
      _wrapper.SetMeasurementResult(ItemTypes.DoseRate, Sensors.IonChamber, StandardUnits.GrayPerSecond, ionChamberRate)
      ' DLP is only computed here, inside the relevant branch, and only from the ion chamber dose.
      SetDlpResult(ionChamberDose)
    Else
      _wrapper.RemoveIfPresent(ItemTypes.Dose, Sensors.IonChamber)
      _wrapper.RemoveIfPresent(ItemTypes.DoseRate, Sensors.IonChamber)
      ' DLP is removed as well, because SetDlpResult is only called when the ion chamber is
      ' relevant.
      _wrapper.RemoveIfPresent(ItemTypes.DoseLengthProduct, Sensors.IonChamber)
    End If
  End Sub

  Private Sub SetDlpResult(dose As Double)
    ' A relevant ion chamber without a connected DLP chamber still drops any earlier DLP result.
    If _configuration.IsDlpChamberConnected = False Then
      _wrapper.RemoveIfPresent(ItemTypes.DoseLengthProduct, Sensors.IonChamber)
      Return
    End If
    Dim dlp As Double = DoseLengthProductCalculator.Calculate(dose)
    _wrapper.SetMeasurementResult(ItemTypes.DoseLengthProduct, Sensors.IonChamber, UnitDefinitions.GrayMeter, dlp)
  End Sub

  Private Sub AddDAPChamberResultsIfPresent(ionChamberRate As Double, ionChamberDose As Double)
    If _configuration.IsSensorRelevant(Sensor.DAPChamber) Then
      _wrapper.SetMeasurementResult(ItemTypes.DoseAreaProduct, Sensors.DAPChamber, UnitDefinitions.GraySquareMeter, ionChamberDose)
      _wrapper.SetMeasurementResult(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber, UnitDefinitions.GraySquareMeterPerSecond, ionChamberRate)
    Else
      _wrapper.RemoveIfPresent(ItemTypes.DoseAreaProduct, Sensors.DAPChamber)
      _wrapper.RemoveIfPresent(ItemTypes.DoseAreaProductRate, Sensors.DAPChamber)
    End If
  End Sub

  Private Sub AddClampResultsIfPresent(maCurrentRate As Double, maCurrent As Double)
    If _configuration.IsSensorRelevant(Sensor.mA) Then
      ' Accumulated charge is stored in ampere-seconds, and the rate in amperes.
      _wrapper.SetMeasurementResult(ItemTypes.Current, Sensors.mA, UnitDefinitions.AmpereSecond, maCurrent)
      _wrapper.SetMeasurementResult(ItemTypes.CurrentRate, Sensors.mA, StandardUnits.Ampere, maCurrentRate)
    Else
      _wrapper.RemoveIfPresent(ItemTypes.Current, Sensors.mA)
      _wrapper.RemoveIfPresent(ItemTypes.CurrentRate, Sensors.mA)
    End If
  End Sub

  Protected Sub AddAgmsResultsIfPresent(kvAverage As Double, filtration As Double, hvl As Double, agmsDose As Double, agmsRate As Double)
    ' The kVcalc sensor's relevance controls every AGMS item. The removal list below matches the
    ' eight items AddAgmsResults sets.
    If _configuration.IsSensorRelevant(Sensor.kVcalc) Then
      AddAgmsResults(kvAverage, filtration, hvl, agmsDose, agmsRate)
    Else
      _wrapper.RemoveIfPresent(ItemTypes.KVAverage, _sensorTypeMulti)
      _wrapper.RemoveIfPresent(ItemTypes.Filtration, _sensorTypeMulti)
      _wrapper.RemoveIfPresent(ItemTypes.HVL, _sensorTypeMulti)
      _wrapper.RemoveIfPresent(ItemTypes.Dose, _sensorTypeMulti)
      _wrapper.RemoveIfPresent(ItemTypes.DoseRate, _sensorTypeMulti)
      _wrapper.RemoveIfPresent(ItemTypes.KVPPV, _sensorTypeMulti)
      _wrapper.RemoveIfPresent(ItemTypes.KiloVoltPeak, _sensorTypeMulti)
      _wrapper.RemoveIfPresent(ItemTypes.KVFftAveragekV, _sensorTypeMulti)
    End If
  End Sub

  Private Sub AddAgmsResults(kvAverage As Double, filtration As Double, hvl As Double, agmsDose As Double, agmsRate As Double)
    Dim cKvAverage As Double
    Dim cAgmsDose As Double
    Dim cAgmsRate As Double
    Dim cHvl As Double

    SyncLock Me
      ' The corrector is built from the uncorrected HVL. Dose and rate both go through
      ' CorrectDose, while filtration is written without correction.
      Dim correction As New MultiSensorCorrector(_multiSensorCorrection, hvl)
      cKvAverage = correction.CorrectVoltage(kvAverage)
      cAgmsDose = correction.CorrectDose(agmsDose)
      cAgmsRate = correction.CorrectDose(agmsRate)
      cHvl = correction.CorrectHVL()
    End SyncLock
    ' Results are written after the lock is released, so the lock covers only the correction step.
    _wrapper.SetMeasurementResult(ItemTypes.Dose, _sensorTypeMulti, StandardUnits.Gray, cAgmsDose)
    _wrapper.SetMeasurementResult(ItemTypes.DoseRate, _sensorTypeMulti, StandardUnits.GrayPerSecond, cAgmsRate)
    _wrapper.SetMeasurementResult(ItemTypes.KVAverage, _sensorTypeMulti, UnitDefinitions.Volt, cKvAverage)
    _wrapper.SetMeasurementResult(ItemTypes.Filtration, _sensorTypeMulti, StandardUnits.Meter, filtration)
    _wrapper.SetMeasurementResult(ItemTypes.HVL, _sensorTypeMulti, StandardUnits.Meter, cHvl)
    ' All four voltage items (average, PPV, peak and FFT average) receive the same corrected kV
    ' average.
    _wrapper.SetMeasurementResult(ItemTypes.KVPPV, _sensorTypeMulti, UnitDefinitions.Volt, cKvAverage)
    _wrapper.SetMeasurementResult(ItemTypes.KiloVoltPeak, _sensorTypeMulti, UnitDefinitions.Volt, cKvAverage)
    _wrapper.SetMeasurementResult(ItemTypes.KVFftAveragekV, _sensorTypeMulti, UnitDefinitions.Volt, cKvAverage)
  End Sub

  Private Sub AddPulseCount(pulseCount As Integer)
    ' Written without a unit, unlike every other result in this class.
    _wrapper.SetMeasurementResult(ItemTypes.TotalPulseCount, Sensors.Digitizer, pulseCount)
  End Sub
End Class
End Namespace
