' Builds a static, read-only map from each sensor kind to the item types it may report, and the
' CLR builds it once per application domain. The shared constructor first fills a mutable
' ItemTypesDictionary with explicit sensor and item pairs. It then adds the framework's standard
' sensor item types to every sensor in Sensors.AllJoined. Finally it freezes the result through
' ReadOnlyItemTypesDictionary.Create. Callers only read SensorItemTypes, and nothing in this class
' changes the map after the constructor finishes.
Imports Obdedex.MeasurementFramework.Types

Public NotInheritable Class SensorItemTypeDefinitions

    ''' <summary>
    ''' Assigned once, in the shared constructor; ReadOnly lets no other code set it.
    ''' </summary>
    Private Shared ReadOnly _sensorItemTypes As ReadOnlyItemTypesDictionary

    ''' <summary>
    ''' Every caller gets the same frozen dictionary; touching this property makes the shared
    ''' constructor run first if it has not yet run.
    ''' </summary>
    Public Shared ReadOnly Property SensorItemTypes() As ReadOnlyItemTypesDictionary
        Get
            Return _sensorItemTypes
        End Get
    End Property

    ''' <summary>
    ''' The CLR runs this once, before the type is first used, so the map is complete before any
    ''' caller can read it.
    ''' </summary>
    Shared Sub New()
        ' Each Add below pairs one sensor with one item type, so a sensor gets many calls; this
        ' mutable dictionary never leaves the constructor.
        Dim dictionary = New ItemTypesDictionary

        ' The digitizer entries cover timing, version, pulse, air-pressure, trigger, prepulse and
        ' threshold items.
        dictionary.Add(Sensors.Digitizer, ItemTypes.StartTime)
        dictionary.Add(Sensors.Digitizer, ItemTypes.Duration)
        dictionary.Add(Sensors.Digitizer, ItemTypes.DriverVersion)
        dictionary.Add(Sensors.Digitizer, ItemTypes.EngineVersion)
        dictionary.Add(Sensors.Digitizer, ItemTypes.TotalPulseCount)
        dictionary.Add(Sensors.Digitizer, ItemTypes.PulseCount)
        dictionary.Add(Sensors.Digitizer, ItemTypes.PulseRate)
        dictionary.Add(Sensors.Digitizer, ItemTypes.PulseList)
        dictionary.Add(Sensors.Digitizer, ItemTypes.PulseAverageDuration)

        dictionary.Add(Sensors.Digitizer, ItemTypes.PulseDutyCylce)
        dictionary.Add(Sensors.Digitizer, ItemTypes.PulseRepetitionPeriod)

        dictionary.Add(Sensors.Digitizer, ItemTypes.AirPressure)
        dictionary.Add(Sensors.Digitizer, ItemTypes.AirPressureIsFromDigitizer)
        dictionary.Add(Sensors.Digitizer, ItemTypes.AirPressureIsOutOfRange)

        dictionary.Add(Sensors.Digitizer, ItemTypes.MeasurementTooShort)
        dictionary.Add(Sensors.Digitizer, ItemTypes.ErrorMessage)
        dictionary.Add(Sensors.Digitizer, ItemTypes.FirmwareVersion)
        dictionary.Add(Sensors.Digitizer, ItemTypes.TriggerLevel)
        dictionary.Add(Sensors.Digitizer, ItemTypes.TriggerSource)
        dictionary.Add(Sensors.Digitizer, ItemTypes.TriggerSensor)
        dictionary.Add(Sensors.Digitizer, ItemTypes.IsDynamicStopTriggerEnabled)

        dictionary.Add(Sensors.Digitizer, ItemTypes.ApplicationVersion)
        dictionary.Add(Sensors.Digitizer, ItemTypes.WaveBandwidthFilterHertz)


        'Prepulse

        dictionary.Add(Sensors.Digitizer, ItemTypes.MainSignalDuration)
        dictionary.Add(Sensors.Digitizer, ItemTypes.PreMainSignalInterval)
        dictionary.Add(Sensors.Digitizer, ItemTypes.PostMainSignalInterval)
        dictionary.Add(Sensors.Digitizer, ItemTypes.PrePulseDuration)
        dictionary.Add(Sensors.Digitizer, ItemTypes.TotalDuration)
        dictionary.Add(Sensors.Digitizer, ItemTypes.PrePulseDetected)
        dictionary.Add(Sensors.Digitizer, ItemTypes.PrePulseDetectionEnabled)
        dictionary.Add(Sensors.Digitizer, ItemTypes.PrePulseTimeInterval)

        ' These two come from StandardItemTypes, not ItemTypes, and are listed here for the
        ' digitizer rather than added through the standard loop at the end.
        dictionary.Add(Sensors.Digitizer, StandardItemTypes.VirtualMeasurementExtractionStartTime)
        dictionary.Add(Sensors.Digitizer, StandardItemTypes.VirtualMeasurementExtractionEndTime)

        dictionary.Add(Sensors.Digitizer, ItemTypes.BackgroundThreshold)
        dictionary.Add(Sensors.Digitizer, ItemTypes.DynamicPulseThreshold)

        ' The ion chamber gets nine dose items. It also gets temperature items, a wave-mode flag,
        ' and the ICByAgms and ICByDD ratios.
        dictionary.Add(Sensors.IonChamber, ItemTypes.Dose)
        dictionary.Add(Sensors.IonChamber, ItemTypes.TotalDose)
        dictionary.Add(Sensors.IonChamber, ItemTypes.DosePerTotalDose)
        dictionary.Add(Sensors.IonChamber, ItemTypes.DoseRate)
        dictionary.Add(Sensors.IonChamber, ItemTypes.DoseRateMax)
        dictionary.Add(Sensors.IonChamber, ItemTypes.DoseRateMin)
        dictionary.Add(Sensors.IonChamber, ItemTypes.DoseRateWave)
        dictionary.Add(Sensors.IonChamber, ItemTypes.DosePerPulse)
        dictionary.Add(Sensors.IonChamber, ItemTypes.DosePermAs)
        dictionary.Add(Sensors.IonChamber, ItemTypes.Temperature)
        dictionary.Add(Sensors.IonChamber, ItemTypes.TemperatureIsFromDigitizer)
        dictionary.Add(Sensors.IonChamber, ItemTypes.TemperatureIsOutOfRange)
        dictionary.Add(Sensors.IonChamber, ItemTypes.DoseRateAndTimeMissingForWaveModeOff)
        dictionary.Add(Sensors.IonChamber, ItemTypes.DoseRatioICByAgms)
        dictionary.Add(Sensors.IonChamber, ItemTypes.DoseRatioICByDD)

        ' Minimum and Maximum are added for the ion chamber, dose diode, multi and mA sensors, but
        ' not for Light or the digitizer.
        dictionary.Add(Sensors.IonChamber, ItemTypes.Minimum)
        dictionary.Add(Sensors.IonChamber, ItemTypes.Maximum)

        ' The dose diode repeats the ion chamber's nine dose items without the temperature items,
        ' and its ratios are DDByAgms and DDByIC.
        dictionary.Add(Sensors.DoseDiode, ItemTypes.Dose)
        dictionary.Add(Sensors.DoseDiode, ItemTypes.TotalDose)
        dictionary.Add(Sensors.DoseDiode, ItemTypes.DosePerTotalDose)
        dictionary.Add(Sensors.DoseDiode, ItemTypes.DoseRate)
        dictionary.Add(Sensors.DoseDiode, ItemTypes.DoseRateMax)
        dictionary.Add(Sensors.DoseDiode, ItemTypes.DoseRateMin)
        dictionary.Add(Sensors.DoseDiode, ItemTypes.DoseRateWave)
        dictionary.Add(Sensors.DoseDiode, ItemTypes.DosePerPulse)
        dictionary.Add(Sensors.DoseDiode, ItemTypes.DosePermAs)

        dictionary.Add(Sensors.DoseDiode, ItemTypes.DoseRatioDDByAgms)
        dictionary.Add(Sensors.DoseDiode, ItemTypes.DoseRatioDDByIC)

        dictionary.Add(Sensors.DoseDiode, ItemTypes.Minimum)
        dictionary.Add(Sensors.DoseDiode, ItemTypes.Maximum)

        ' Light gets only these two rate items, besides the standard ones added by the loop.
        dictionary.Add(Sensors.Light, ItemTypes.LuminanceRate)
        dictionary.Add(Sensors.Light, ItemTypes.IlluminanceRate)

        ' Multi has the same nine dose items, plus kV, HVL, filtration, FFT, wave and spectrum
        ' items and the calibration and correction identifiers.
        dictionary.Add(Sensors.Multi, ItemTypes.Dose)
        dictionary.Add(Sensors.Multi, ItemTypes.TotalDose)
        dictionary.Add(Sensors.Multi, ItemTypes.DosePerTotalDose)
        dictionary.Add(Sensors.Multi, ItemTypes.DoseRate)
        dictionary.Add(Sensors.Multi, ItemTypes.DoseRateMax)
        dictionary.Add(Sensors.Multi, ItemTypes.DoseRateMin)
        dictionary.Add(Sensors.Multi, ItemTypes.DoseRateWave)
        dictionary.Add(Sensors.Multi, ItemTypes.DosePerPulse)
        dictionary.Add(Sensors.Multi, ItemTypes.DosePermAs)
        dictionary.Add(Sensors.Multi, ItemTypes.KVAverage)
        dictionary.Add(Sensors.Multi, ItemTypes.HVL)
        dictionary.Add(Sensors.Multi, ItemTypes.Filtration)
        dictionary.Add(Sensors.Multi, ItemTypes.KVPPV)
        dictionary.Add(Sensors.Multi, ItemTypes.KVFftPeakRippleFrequency)
        dictionary.Add(Sensors.Multi, ItemTypes.KiloVoltPeak)
        dictionary.Add(Sensors.Multi, ItemTypes.KVFftZeroToPeakRipple)
        dictionary.Add(Sensors.Multi, ItemTypes.KVFftAveragekV)
        dictionary.Add(Sensors.Multi, ItemTypes.KVFftTimeCompressionFactor)
        dictionary.Add(Sensors.Multi, ItemTypes.KVFftPulseRepitionFrequency)
        dictionary.Add(Sensors.Multi, ItemTypes.KVFftRMSkVNoise)
        dictionary.Add(Sensors.Multi, ItemTypes.KVWave)
        dictionary.Add(Sensors.Multi, ItemTypes.KVSpectrum)
        dictionary.Add(Sensors.Multi, ItemTypes.CalibrationTitle)
        dictionary.Add(Sensors.Multi, ItemTypes.CalibrationName)
        dictionary.Add(Sensors.Multi, ItemTypes.CalibrationGuid)
        dictionary.Add(Sensors.Multi, ItemTypes.CorrectionName)
        dictionary.Add(Sensors.Multi, ItemTypes.CorrectionGuid)

        dictionary.Add(Sensors.Multi, ItemTypes.TubeAnode)
        dictionary.Add(Sensors.Multi, ItemTypes.TubeFilter)

        ' Modality is keyed under Sensors.Null, not Multi, even though it sits among the Multi
        ' entries.
        dictionary.Add(Sensors.Null, ItemTypes.Modality)

        ' These are status flags for the multi sensor, one per condition, such as too many FFT
        ' drop-outs, out-of-range filtration or kV, or a low signal.
        dictionary.Add(Sensors.Multi, ItemTypes.HideCalibrationTitle)
        dictionary.Add(Sensors.Multi, ItemTypes.KVFftTooManyDropOuts)
        dictionary.Add(Sensors.Multi, ItemTypes.KVFftInsufficientPoints)
        dictionary.Add(Sensors.Multi, ItemTypes.KVIterationsReachedMaxLimit)
        dictionary.Add(Sensors.Multi, ItemTypes.FiltrationIsOutOfRange)
        dictionary.Add(Sensors.Multi, ItemTypes.AveragekVIsOutOfRange)
        dictionary.Add(Sensors.Multi, ItemTypes.SignalIsTooLow)
        dictionary.Add(Sensors.Multi, ItemTypes.DoseRatioAgmsByDD)
        dictionary.Add(Sensors.Multi, ItemTypes.DoseRatioAgmsByIC)

        ' Multi gets kV-specific range and duration items on top of the generic Minimum and
        ' Maximum.
        dictionary.Add(Sensors.Multi, ItemTypes.Minimum)
        dictionary.Add(Sensors.Multi, ItemTypes.Maximum)
        dictionary.Add(Sensors.Multi, ItemTypes.KVMinimum)
        dictionary.Add(Sensors.Multi, ItemTypes.KVMaximum)
        dictionary.Add(Sensors.Multi, ItemTypes.KVDuration)

        ' The mA sensor reports current rather than dose: a total, a rate with its extremes, and a
        ' wave.
        dictionary.Add(Sensors.mA, ItemTypes.Current)
        dictionary.Add(Sensors.mA, ItemTypes.CurrentRate)
        dictionary.Add(Sensors.mA, ItemTypes.CurrentRateMax)
        dictionary.Add(Sensors.mA, ItemTypes.CurrentRateMin)
        dictionary.Add(Sensors.mA, ItemTypes.CurrentWave)

        dictionary.Add(Sensors.mA, ItemTypes.Minimum)
        dictionary.Add(Sensors.mA, ItemTypes.Maximum)


        ' The user-entered exposure values, location and comment are keyed under Sensors.Null,
        ' alongside Modality.
        dictionary.Add(Sensors.Null, ItemTypes.UserkV)
        dictionary.Add(Sensors.Null, ItemTypes.UsermA)
        dictionary.Add(Sensors.Null, ItemTypes.UserDuration)
        dictionary.Add(Sensors.Null, ItemTypes.UsermAs)
        dictionary.Add(Sensors.Null, ItemTypes.UserSDD)
        dictionary.Add(Sensors.Null, ItemTypes.UserLocation)

        dictionary.Add(Sensors.Null, ItemTypes.UserComment)

        ' Adds the standard item set to each sensor in Sensors.AllJoined; a sensor not in that
        ' collection keeps only the explicit pairs above.
        For Each singleSensor In Sensors.AllJoined
            AddSensorStandardItemTypes(dictionary, singleSensor)
        Next

        ' Create is called only after every Add, so the published read-only dictionary is built
        ' from the full set of pairs.
        _sensorItemTypes = ReadOnlyItemTypesDictionary.Create(dictionary)
    End Sub


    ''' <summary>
    ''' Appends each entry of ItemTypes.StandardSensorItemTypes to one sensor by changing the
    ''' dictionary passed in; the constructor calls it once for each sensor.
    ''' </summary>
    Private Shared Sub AddSensorStandardItemTypes(ByVal sensorsWithItemTypes As ItemTypesDictionary, ByVal sensor As SensorType)
        For Each t In ItemTypes.StandardSensorItemTypes
            sensorsWithItemTypes.Add(sensor, t)
        Next
    End Sub

End Class
