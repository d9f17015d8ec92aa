' Builds a fixed table that pairs sensor entries from Sensors with their associated item types,
' and exposes it only through a read-only wrapper. The shared constructor fills a local
' ItemTypesDictionary with explicit per-sensor lists. It then gives every sensor in
' Sensors.AccuGoldSensors the common standard set through AddSensorStandardItemTypes, and wraps
' the result as the last step. Because the class cannot be instantiated, SensorItemTypes is the
' only way in. The runtime runs the shared constructor to completion before the first access to
' that field, so callers never see a half-built table.
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types

''' <summary>
''' The class is sealed and has only a private constructor, so it serves purely as a holder for
''' shared data. The table is keyed by SensorType, so one item type may appear under several
''' sensors. For example, PeakAverageRate is listed for IonChamber, DAPChamber, DLPChamber,
''' DoseDiode and Multi.
''' </summary>
Public NotInheritable Class SensorItemTypeDefinitions


    ''' <summary>
    ''' Defines the standard and non-standard item types for each sensor type
    ''' used by the AccuGold line of products.
    ''' IMPORTANT: the Data Model (or any other class) must NOT modify this Dictionary.
    ''' </summary>
    Public Shared ReadOnly SensorItemTypes As ReadOnlyItemTypesDictionary

    ''' <summary>
    ''' The private, empty constructor stops any code outside this class from creating an instance,
    ''' so no per-instance state can exist beside the shared table.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The runtime runs this at most once, before the first access to any shared member.
    ''' SensorItemTypes is ReadOnly, so this is the only place outside its declaration where it can
    ''' be assigned. If any Add or the final Create throws here, the .NET runtime reports a
    ''' TypeInitializationException on that access and on every later one, which leaves the table
    ''' unreachable for the rest of the process.
    ''' </summary>
    Shared Sub New()
        ' This is a mutable local used only while building. It is passed just to
        ' AddSensorStandardItemTypes and ReadOnlyItemTypesDictionary.Create, so no field of this
        ' class keeps a writable reference to it once the constructor returns.
        Dim sensorItems As New ItemTypesDictionary

        ' The Digitizer block has 75 explicit entries. It holds acquisition and timing items,
        ' pulse statistics and version or identification items, rather than dose quantities.
        ' Per-region families such as DurationRoi1 to DurationRoi3 are always listed as a full set
        ' of three.
        sensorItems.Add(Sensors.Digitizer, ItemTypes.AirPressure)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.AirPressureIsFromDigitizer)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.AirPressureIsOutOfRange)
        ' These four version items also appear under Sensors.System further down. This shows that
        ' the same item type can sit under two sensors without either entry replacing the other in
        ' this code's intent.
        sensorItems.Add(Sensors.Digitizer, ItemTypes.ApplicationInformalVersion)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.ApplicationVersion)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.BackgroundThreshold)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.DriverVersion)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.Duration)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.DurationRoi1)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.DurationRoi2)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.DurationRoi3)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.DynamicPulseThreshold)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.EndTimeRoi1)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.EndTimeRoi2)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.EndTimeRoi3)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.EngineVersion)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.ErrorMessage)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.ExtraAl)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.FirmwareVersion)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.FullWidthHalfMax)
        ' HasProfileRoi has no numeric suffix, unlike the Roi1 to Roi3 families around it, so it
        ' is a single item for the sensor and not a per-region one.
        sensorItems.Add(Sensors.Digitizer, ItemTypes.HasProfileRoi)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.IsICEnabled)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.IsDDEnabled)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.IsMAEnabled)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.IsComboModeEnabled)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.IsDynamicStopTriggerEnabled)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.MainSignalDuration)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.MeasurementStack)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.MeasurementMode)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.MeasurementTooShort)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.NoPaddle)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.NuggetControllerVersion)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.NuggetName)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.NuggetRawId)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.NuggetVersion)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.NuggetWifiMac)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.NuggetWifiVersion)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PostMainSignalInterval)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PreMainSignalInterval)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PrePulseDetected)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PrePulseDetectedRoi1)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PrePulseDetectedRoi2)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PrePulseDetectedRoi3)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PrePulseDetectionEnabled)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PrePulseDuration)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PrePulseDurationRoi1)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PrePulseDurationRoi2)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PrePulseDurationRoi3)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PrePulseTimeInterval)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PulseAverageDuration)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PulseAverageDurationRoi1)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PulseAverageDurationRoi2)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PulseAverageDurationRoi3)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PulseCount)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PulseList)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PulseRate)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PulseRateRoi1)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PulseRateRoi2)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.PulseRateRoi3)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.RawDataFileName)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.StartTime)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.StartTimeRoi1)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.StartTimeRoi2)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.StartTimeRoi3)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.TotalDuration)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.TotalPulseCount)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.TotalPulseCountRoi1)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.TotalPulseCountRoi2)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.TotalPulseCountRoi3)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.TriggerLevel)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.TriggerSensor)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.TriggerSource)
        sensorItems.Add(Sensors.Digitizer, ItemTypes.WaveBandwidthFilterHertz)
        ' These last two Digitizer entries come from StandardItemTypes instead of ItemTypes. They
        ' are added here by hand only for the Digitizer, separately from the
        ' StandardSensorItemTypes loop at the end of the constructor.
        sensorItems.Add(Sensors.Digitizer, StandardItemTypes.VirtualMeasurementExtractionEndTime)
        sensorItems.Add(Sensors.Digitizer, StandardItemTypes.VirtualMeasurementExtractionStartTime)


        'Ion chamber
        sensorItems.Add(Sensors.IonChamber, ItemTypes.Dose)
        ' The ion chamber block has 34 explicit entries. It covers dose, dose rate, per-mAs and
        ' per-pulse dose, each with its three region variants, along with temperature flags.
        ' DoseLengthProduct also appears here, in addition to its place in the DLP chamber block.
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DoseLengthProduct)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DosePermAs)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DosePermAsRoi1)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DosePermAsRoi2)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DosePermAsRoi3)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DosePerPulse)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DosePerPulseRoi1)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DosePerPulseRoi2)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DosePerPulseRoi3)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DoseRate)
        ' This flag item belongs only to the ion chamber. The dose diode and multi sensor lists
        ' include DoseRateWave but do not include this entry.
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DoseRateAndTimeMissingForWaveModeOff)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DoseRateMax)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DoseRateMin)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DoseRateRoi1)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DoseRateRoi2)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DoseRateRoi3)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DoseRateWave)
        ' Dose ratios are keyed to the sensor that forms the numerator in their names. The dose
        ' diode block below holds DoseRatioDDByAgms and DoseRatioDDByIC instead of this one.
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DoseRatioICByAgms)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DoseRoi1)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DoseRoi2)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.DoseRoi3)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.FWHMRate)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.Maximum)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.Minimum)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.OverallDoseRate)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.PeakAverageRate)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.PeakAverageRateRoi1)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.PeakAverageRateRoi2)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.PeakAverageRateRoi3)
        ' The temperature triple of value, source flag and out-of-range flag appears together
        ' under IonChamber, DAPChamber, DLPChamber and DAPCheckPlus. It does not appear under
        ' DoseDiode or Multi.
        sensorItems.Add(Sensors.IonChamber, ItemTypes.Temperature)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.TemperatureIsFromDigitizer)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.TemperatureIsOutOfRange)
        sensorItems.Add(Sensors.IonChamber, ItemTypes.TotalDose)

        'DAP Chamber
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProduct)
        ' The DAP chamber block has 25 explicit entries. Together with the DoseAreaProduct entry
        ' above it, it mirrors the structure of the DLP block that follows: total, per-mAs,
        ' per-pulse, rate and wave, each with three regions. It adds PeakAverageRate and the
        ' temperature triple.
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductPermAs)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductPermAsRoi1)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductPermAsRoi2)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductPermAsRoi3)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductPerPulse)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductPerPulseRoi1)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductPerPulseRoi2)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductPerPulseRoi3)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductRate)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductRateRoi1)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductRateRoi2)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductRateRoi3)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductRateWave)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductRoi1)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductRoi2)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.DoseAreaProductRoi3)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.OverallDoseAreaProductRate)
        ' PeakAverageRate and its region variants are shared by name with the dose sensors. Any
        ' code that looks up by item type alone therefore gets several sensors back.
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.PeakAverageRate)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.PeakAverageRateRoi1)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.PeakAverageRateRoi2)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.PeakAverageRateRoi3)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.Temperature)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.TemperatureIsFromDigitizer)
        sensorItems.Add(Sensors.DAPChamber, ItemTypes.TemperatureIsOutOfRange)

        'DLP Chamber
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProduct)
        ' The DLP chamber block has 25 explicit entries and matches the DAP chamber block one for
        ' one, with DoseLengthProduct in place of DoseAreaProduct in every name.
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductPermAs)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductPermAsRoi1)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductPermAsRoi2)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductPermAsRoi3)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductPerPulse)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductPerPulseRoi1)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductPerPulseRoi2)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductPerPulseRoi3)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductRate)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductRateRoi1)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductRateRoi2)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductRateRoi3)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductRateWave)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductRoi1)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductRoi2)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.DoseLengthProductRoi3)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.OverallDoseLengthProductRate)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.PeakAverageRate)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.PeakAverageRateRoi1)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.PeakAverageRateRoi2)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.PeakAverageRateRoi3)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.Temperature)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.TemperatureIsFromDigitizer)
        sensorItems.Add(Sensors.DLPChamber, ItemTypes.TemperatureIsOutOfRange)

        'Dose Diode

        sensorItems.Add(Sensors.DoseDiode, ItemTypes.Dose)
        ' The dose diode block has 30 explicit entries. It matches the ion chamber list except
        ' that it drops DoseLengthProduct, DoseRateAndTimeMissingForWaveModeOff and the
        ' temperature triple, and it has two ratio items instead of one.
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DosePermAs)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DosePermAsRoi1)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DosePermAsRoi2)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DosePermAsRoi3)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DosePerPulse)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DosePerPulseRoi1)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DosePerPulseRoi2)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DosePerPulseRoi3)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DoseRate)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DoseRateMax)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DoseRateMin)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DoseRateRoi1)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DoseRateRoi2)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DoseRateRoi3)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DoseRateWave)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DoseRatioDDByAgms)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DoseRatioDDByIC)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DoseRoi1)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DoseRoi2)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.DoseRoi3)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.FWHMRate)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.Maximum)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.Minimum)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.OverallDoseRate)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.PeakAverageRate)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.PeakAverageRateRoi1)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.PeakAverageRateRoi2)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.PeakAverageRateRoi3)
        sensorItems.Add(Sensors.DoseDiode, ItemTypes.TotalDose)

        'Light
        sensorItems.Add(Sensors.Light, ItemTypes.IlluminanceRate)
        sensorItems.Add(Sensors.Light, ItemTypes.IlluminanceRateRoi1)
        sensorItems.Add(Sensors.Light, ItemTypes.IlluminanceRateRoi2)
        sensorItems.Add(Sensors.Light, ItemTypes.IlluminanceRateRoi3)
        sensorItems.Add(Sensors.Light, ItemTypes.LuminanceRate)
        sensorItems.Add(Sensors.Light, ItemTypes.LuminanceRateRoi1)
        sensorItems.Add(Sensors.Light, ItemTypes.LuminanceRateRoi2)
        sensorItems.Add(Sensors.Light, ItemTypes.LuminanceRateRoi3)

        'DAP Check+
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.DoseAreaProduct)
        ' The DAPCheckPlus block has 16 entries. It is a smaller form of the DAP chamber list,
        ' with no per-mAs items, no DoseAreaProductRateWave and no PeakAverageRate family, but the
        ' temperature triple is kept.
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.DoseAreaProductPerPulse)
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.DoseAreaProductPerPulseRoi1)
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.DoseAreaProductPerPulseRoi2)
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.DoseAreaProductPerPulseRoi3)
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.DoseAreaProductRate)
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.DoseAreaProductRateRoi1)
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.DoseAreaProductRateRoi2)
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.DoseAreaProductRateRoi3)
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.DoseAreaProductRoi1)
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.DoseAreaProductRoi2)
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.DoseAreaProductRoi3)
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.OverallDoseAreaProductRate)
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.Temperature)
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.TemperatureIsFromDigitizer)
        sensorItems.Add(Sensors.DAPCheckPlus, ItemTypes.TemperatureIsOutOfRange)

        'Multi
        sensorItems.Add(Sensors.Multi, ItemTypes.AveragekVIsOutOfRange)
        ' Multi is the largest block, with 90 explicit entries. It combines dose items, beam
        ' quality items (filtration, HVL and kV variants), pulse statistics, and calibration and
        ' correction identifiers. Several of its families, such as PulseRate and TotalPulseCount,
        ' are also listed under Digitizer.
        sensorItems.Add(Sensors.Multi, ItemTypes.CalibrationGuid)
        sensorItems.Add(Sensors.Multi, ItemTypes.CalibrationName)
        sensorItems.Add(Sensors.Multi, ItemTypes.CalibrationTitle)
        sensorItems.Add(Sensors.Multi, ItemTypes.CalibrationTitleRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.CalibrationTitleRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.CalibrationTitleRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.CorrectionGuid)
        sensorItems.Add(Sensors.Multi, ItemTypes.CorrectionName)
        sensorItems.Add(Sensors.Multi, ItemTypes.Dose)
        sensorItems.Add(Sensors.Multi, ItemTypes.DosePermAs)
        sensorItems.Add(Sensors.Multi, ItemTypes.DosePermAsRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.DosePermAsRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.DosePermAsRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.DosePerPulse)
        sensorItems.Add(Sensors.Multi, ItemTypes.DosePerPulseRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.DosePerPulseRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.DosePerPulseRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.DoseRate)
        sensorItems.Add(Sensors.Multi, ItemTypes.DoseRateMax)
        sensorItems.Add(Sensors.Multi, ItemTypes.DoseRateMin)
        sensorItems.Add(Sensors.Multi, ItemTypes.DoseRateRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.DoseRateRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.DoseRateRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.DoseRateWave)
        sensorItems.Add(Sensors.Multi, ItemTypes.DoseRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.DoseRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.DoseRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.Filtration)
        sensorItems.Add(Sensors.Multi, ItemTypes.FiltrationIsOutOfRange)
        sensorItems.Add(Sensors.Multi, ItemTypes.FiltrationRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.FiltrationRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.FiltrationRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.FWHMRate)
        ' HideCalibrationTitle is stored as an item type under Multi like any measured value. The
        ' table makes no distinction between flags, settings and results.
        sensorItems.Add(Sensors.Multi, ItemTypes.HideCalibrationTitle)
        sensorItems.Add(Sensors.Multi, ItemTypes.HVL)
        sensorItems.Add(Sensors.Multi, ItemTypes.HVLRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.HVLRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.HVLRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.KiloVoltPeak)
        sensorItems.Add(Sensors.Multi, ItemTypes.KiloVoltPeakRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.KiloVoltPeakRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.KiloVoltPeakRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVAverage)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVAverageRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVAverageRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVAverageRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVDuration)
        ' The KVFft entries are grouped under Multi only. Of these, only KVFftAveragekV has the
        ' three region variants; the remaining KVFft items are single values.
        sensorItems.Add(Sensors.Multi, ItemTypes.KVFftAveragekV)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVFftAveragekVRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVFftAveragekVRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVFftAveragekVRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVFftInsufficientPoints)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVFftPeakRippleFrequency)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVFftPulseRepitionFrequency)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVFftRMSkVNoise)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVFftTimeCompressionFactor)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVFftTooManyDropOuts)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVIterationsReachedMaxLimit)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVMaximum)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVMinimum)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVPPV)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVPPVRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVPPVRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVPPVRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVSpectrum)
        sensorItems.Add(Sensors.Multi, ItemTypes.KVWave)
        sensorItems.Add(Sensors.Multi, ItemTypes.Maximum)
        sensorItems.Add(Sensors.Multi, ItemTypes.Minimum)
        sensorItems.Add(Sensors.Multi, ItemTypes.OverallDoseRate)
        sensorItems.Add(Sensors.Multi, ItemTypes.PeakAverageRate)
        sensorItems.Add(Sensors.Multi, ItemTypes.PeakAverageRateRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.PeakAverageRateRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.PeakAverageRateRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.PulseAverageDuration)
        sensorItems.Add(Sensors.Multi, ItemTypes.PulseAverageDurationRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.PulseAverageDurationRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.PulseAverageDurationRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.PulseRate)
        sensorItems.Add(Sensors.Multi, ItemTypes.PulseRateRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.PulseRateRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.PulseRateRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.SignalIsTooLow)
        sensorItems.Add(Sensors.Multi, ItemTypes.TotalDose)
        sensorItems.Add(Sensors.Multi, ItemTypes.TotalPulseCount)
        sensorItems.Add(Sensors.Multi, ItemTypes.TotalPulseCountRoi1)
        sensorItems.Add(Sensors.Multi, ItemTypes.TotalPulseCountRoi2)
        sensorItems.Add(Sensors.Multi, ItemTypes.TotalPulseCountRoi3)
        sensorItems.Add(Sensors.Multi, ItemTypes.TubeAnode)
        sensorItems.Add(Sensors.Multi, ItemTypes.TubeFilter)

        'mA
        sensorItems.Add(Sensors.mA, ItemTypes.Current)
        ' The mA block has 20 entries. It follows the dose-sensor pattern (total, per pulse, rate,
        ' min, max, wave, overall rate and FWHMRate) but uses current items and has no
        ' PeakAverageRate family.
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentPerPulse)
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentPerPulseRoi1)
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentPerPulseRoi2)
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentPerPulseRoi3)
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentRate)
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentRateMax)
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentRateMin)
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentRatePerPulse)
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentRateRoi1)
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentRateRoi2)
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentRateRoi3)
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentRoi1)
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentRoi2)
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentRoi3)
        sensorItems.Add(Sensors.mA, ItemTypes.CurrentWave)
        sensorItems.Add(Sensors.mA, ItemTypes.FWHMRate)
        sensorItems.Add(Sensors.mA, ItemTypes.Maximum)
        sensorItems.Add(Sensors.mA, ItemTypes.Minimum)
        sensorItems.Add(Sensors.mA, ItemTypes.OverallCurrentRate)

        'Dynalyzer

        sensorItems.Add(Sensors.Dynalyzer, ItemTypes.KiloVoltPeak)
        ' The Dynalyzer block has 13 entries: the same KiloVoltPeak, KVAverage and KVPPV families
        ' as Multi, each with three regions, plus KVSecond, which appears nowhere else in this
        ' table.
        sensorItems.Add(Sensors.Dynalyzer, ItemTypes.KiloVoltPeakRoi1)
        sensorItems.Add(Sensors.Dynalyzer, ItemTypes.KiloVoltPeakRoi2)
        sensorItems.Add(Sensors.Dynalyzer, ItemTypes.KiloVoltPeakRoi3)
        sensorItems.Add(Sensors.Dynalyzer, ItemTypes.KVAverage)
        sensorItems.Add(Sensors.Dynalyzer, ItemTypes.KVAverageRoi1)
        sensorItems.Add(Sensors.Dynalyzer, ItemTypes.KVAverageRoi2)
        sensorItems.Add(Sensors.Dynalyzer, ItemTypes.KVAverageRoi3)
        sensorItems.Add(Sensors.Dynalyzer, ItemTypes.KVPPV)
        sensorItems.Add(Sensors.Dynalyzer, ItemTypes.KVPPVRoi1)
        sensorItems.Add(Sensors.Dynalyzer, ItemTypes.KVPPVRoi2)
        sensorItems.Add(Sensors.Dynalyzer, ItemTypes.KVPPVRoi3)
        sensorItems.Add(Sensors.Dynalyzer, ItemTypes.KVSecond)

        'System Item Types
        sensorItems.Add(Sensors.System, ItemTypes.ApplicationInformalVersion)
        ' The System entry collects version, serial and type items for the unit itself. Four of
        ' them are also listed under Digitizer.
        sensorItems.Add(Sensors.System, ItemTypes.ApplicationVersion)
        sensorItems.Add(Sensors.System, ItemTypes.EngineVersion)
        sensorItems.Add(Sensors.System, ItemTypes.FirmwareVersion)
        sensorItems.Add(Sensors.System, ItemTypes.HardwareVersion)
        sensorItems.Add(Sensors.System, ItemTypes.ImageVersion)
        sensorItems.Add(Sensors.System, ItemTypes.ProfileLibraryVersion)
        sensorItems.Add(Sensors.System, ItemTypes.Serial)
        sensorItems.Add(Sensors.System, ItemTypes.Type)

        'Other

        sensorItems.Add(Sensors.Null, ItemTypes.Modality)
        ' Modality and the User items are keyed under Sensors.Null rather than under any named
        ' sensor entry. Lookups for them must use that key.
        sensorItems.Add(Sensors.Null, ItemTypes.UserComment)
        sensorItems.Add(Sensors.Null, ItemTypes.UserDuration)
        sensorItems.Add(Sensors.Null, ItemTypes.UserkV)
        sensorItems.Add(Sensors.Null, ItemTypes.UserLocation)
        sensorItems.Add(Sensors.Null, ItemTypes.UsermA)
        sensorItems.Add(Sensors.Null, ItemTypes.UsermAs)
        sensorItems.Add(Sensors.Null, ItemTypes.UserSDD)

        ' This runs after all explicit lists, so the standard set is appended after each listed
        ' sensor's own entries. Only sensors in Sensors.AccuGoldSensors receive it; a sensor keyed
        ' above but missing from that collection gets only its explicit list. What happens when a
        ' pair is already present depends on ItemTypesDictionary.Add.
        For Each s As SensorType In Sensors.AccuGoldSensors
            AddSensorStandardItemTypes(sensorItems, s)
        Next

        ' Assignment happens last so that the shared field is never seen holding a partly filled
        ' table. From here on, readers get only the wrapper returned by
        ' ReadOnlyItemTypesDictionary.Create.
        SensorItemTypes = ReadOnlyItemTypesDictionary.Create(sensorItems)
    End Sub


    ''' <summary>
    ''' The caller's dictionary is modified in place and nothing is returned. This method is called
    ''' only from the shared constructor, once per sensor, while the dictionary is still the
    ''' writable local.
    ''' </summary>
    Private Shared Sub AddSensorStandardItemTypes(ByVal sensorsWithItemTypes As ItemTypesDictionary,
        ByVal sensor As SensorType)

        ' Every item type in ItemTypes.StandardSensorItemTypes is paired with the given sensor in
        ' the collection's order. An empty collection adds nothing and leaves the sensor with only
        ' its explicit entries.
        For Each itemType As ItemType In ItemTypes.StandardSensorItemTypes
            sensorsWithItemTypes.Add(sensor, itemType)
        Next

    End Sub

End Class
