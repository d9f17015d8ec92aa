' Holds a fixed table that maps field and property name strings to TypeAndUnit pairs, each made
' from an ItemType and an AtomUnit, plus a reverse table from ItemType back to the name. The
' shared Default property builds the one standard instance on first use, inside a lock.
' CreateStandard fills the dictionary through the private three-argument Add, then
' PopulateItemKeyFromItemTypeDictionary walks the finished entries to fill the reverse map.
' Callers look up a name with the inherited indexer, or get a name back from an item type with
' GetItemTypeKey. The reverse map is filled only on that build path, so it holds only the entries
' present when the build finished.
#Region " Namespaces "

Imports System.Runtime.Serialization
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.Devices.AccuGold.Definitions

#End Region

''' <summary>
''' The mapping of field and property names to MeasurementFramework 
''' <seealso cref="TypeAndUnit"/> instances.
''' </summary>
''' <remarks>
''' To retrieve the item type of a data field set its name in the closed brackets.
''' </remarks>
<Serializable>
Public NotInheritable Class TypeAndUnitDictionary
    Inherits Dictionary(Of String, TypeAndUnit)

#Region " Attributes "

    ''' <summary>
    ''' Static singleton.
    ''' </summary>
    Private Shared _singleton As TypeAndUnitDictionary

    ''' <summary>
    ''' Guards the first build of the singleton.
    ''' </summary>
    Private Shared ReadOnly _singletonLock As New Object

    ''' <summary>
    ''' Dictionary we use for item key retrieval.
    ''' </summary>
    Private ReadOnly _itemKeyFromItemTypeDictionary As New Dictionary(Of ItemType, String)

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Private parameterless constructor, used only by CreateStandard. Its implicit MyBase.New()
    ''' gives the base dictionary the default string comparer, so keys are matched exactly and
    ''' case-sensitively: Default("Hvl") finds the HVL entry, but Default("hvl") makes the indexer
    ''' throw KeyNotFoundException. With this constructor private and the class NotInheritable,
    ''' outside code cannot build an instance with New, so Default is the normal way in.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Serialization constructor, which the formatter calls because the class is marked
    ''' Serializable and the base Dictionary implements ISerializable. It only hands info and
    ''' context to the base, which restores the name-to-TypeAndUnit entries. The reverse-map field
    ''' still starts as a new, empty dictionary here, and nothing on this path fills it. So
    ''' GetItemTypeKey on a deserialized instance throws KeyNotFoundException for every item type,
    ''' even though the forward lookups work.
    ''' </summary>
    Private Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Returns the shared standard table and builds it on the first access. Each call takes the
    ''' lock, including calls after the build, so concurrent first callers cannot both run
    ''' CreateStandard. For example, Default("Temp") gives the pair ItemTypes.Temperature with
    ''' StandardUnits.Celsius, and Default("Temp").ItemType is what
    ''' PopulateItemKeyFromItemTypeDictionary stores as the reverse key.
    ''' </summary>
    Public Shared ReadOnly Property [Default] As TypeAndUnitDictionary
        Get
            ' The null check and the build must sit in the same lock. Without it, two threads
            ' could both see Nothing, and each would run CreateStandard. The second would then
            ' replace the instance that the first thread had already handed to its caller.
            SyncLock _singletonLock
                If _singleton Is Nothing Then
                    ' CreateStandard returns nothing. It assigns _singleton itself and then fills
                    ' the reverse map on it, so both steps finish before the lock is released.
                    CreateStandard()
                End If
            End SyncLock

            ' This read sits outside the lock. By this point _singleton has been assigned, either
            ' by this call or by an earlier one, unless CreateStandard threw an exception part-way
            ' through.
            Return _singleton
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Builds the standard instance and then its reverse map. It must be called only from Default
    ''' while the lock is held. A second call would replace the shared instance with a new one, and
    ''' references that callers already hold would still point to the old one.
    ''' </summary>
    Private Shared Sub CreateStandard()
        ' Each brace triple in the From list calls Add(key, type, unit). VB resolves that call to
        ' the private three-argument overload below, which is reachable here because this code is
        ' inside the class. Two key styles appear and lookups must use the exact one. Per-region
        ' measurements add a Roi suffix: "AveVoltageRoi2" gives KVAverageRoi2 in Volt. Per-region
        ' flags add a colon and a number: "KvHigh:2" gives KVIsTooHighRoi2. StandardUnits.Empty
        ' marks entries that carry no physical unit, such as flags, text, identifiers and counts.
        ' A repeated key makes the base Add throw ArgumentException.
        _singleton = New TypeAndUnitDictionary From {
            {"ActualEndDelaySeconds", ItemTypes.ActualEndOfExposureDelay, StandardUnits.Second},
            {"AirPressure", ItemTypes.AirPressure, UnitDefinitions.HectoPascal},
            {"AirPressureOutOfRange", ItemTypes.AirPressureIsOutOfRange, StandardUnits.Empty},
            {"AvePeakVoltage", ItemTypes.KiloVoltPeak, StandardUnits.Volt},
            {"AvePeakVoltageRoi1", ItemTypes.KiloVoltPeakRoi1, StandardUnits.Volt},
            {"AvePeakVoltageRoi2", ItemTypes.KiloVoltPeakRoi2, StandardUnits.Volt},
            {"AvePeakVoltageRoi3", ItemTypes.KiloVoltPeakRoi3, StandardUnits.Volt},
            {"AveragePeak", ItemTypes.PeakAverage, StandardUnits.GrayPerSecond},
            {"AveragePeakRate", ItemTypes.PeakAverageRate, StandardUnits.GrayPerSecond},
            {"AveragePeakRateRoi1", ItemTypes.PeakAverageRateRoi1, StandardUnits.GrayPerSecond},
            {"AveragePeakRateRoi2", ItemTypes.PeakAverageRateRoi2, StandardUnits.GrayPerSecond},
            {"AveragePeakRateRoi3", ItemTypes.PeakAverageRateRoi3, StandardUnits.GrayPerSecond},
            {"AveVoltage", ItemTypes.KVAverage, StandardUnits.Volt},
            {"AveVoltageHold", ItemTypes.KVAverageHold, StandardUnits.Volt},
            {"AveVoltageRoi1", ItemTypes.KVAverageRoi1, StandardUnits.Volt},
            {"AveVoltageRoi2", ItemTypes.KVAverageRoi2, StandardUnits.Volt},
            {"AveVoltageRoi3", ItemTypes.KVAverageRoi3, StandardUnits.Volt},
            {"BiasedAverageVoltage", ItemTypes.KVFftAveragekV, StandardUnits.Volt},
            {"BiasedAverageVoltageRoi1", ItemTypes.KVFftAveragekVRoi1, StandardUnits.Volt},
            {"BiasedAverageVoltageRoi2", ItemTypes.KVFftAveragekVRoi2, StandardUnits.Volt},
            {"BiasedAverageVoltageRoi3", ItemTypes.KVFftAveragekVRoi3, StandardUnits.Volt},
            {"CalAnode", ItemTypes.TubeAnode, StandardUnits.Empty},
            {"CalDate", ItemTypes.CalibrationDate, StandardUnits.Empty},
            {"CalFilter", ItemTypes.TubeFilter, StandardUnits.Empty},
            {"CalId", ItemTypes.CalibrationGuid, StandardUnits.Empty},
            {"CalLabel", ItemTypes.CalibrationTitle, StandardUnits.Empty},
            {"CalLabelRoi1", ItemTypes.CalibrationTitleRoi1, StandardUnits.Empty},
            {"CalLabelRoi2", ItemTypes.CalibrationTitleRoi2, StandardUnits.Empty},
            {"CalLabelRoi3", ItemTypes.CalibrationTitleRoi3, StandardUnits.Empty},
            {"CalLabId", ItemTypes.CalibrationLab, StandardUnits.Empty},
            {"CanSetEndDelaySeconds", ItemTypes.CanSetEndOfExposureDelay, StandardUnits.Empty},
            {"Charge", ItemTypes.Current, UnitDefinitions.AmpereSecond},
            {"ChargeRoi1", ItemTypes.CurrentRoi1, UnitDefinitions.AmpereSecond},
            {"ChargeRoi2", ItemTypes.CurrentRoi2, UnitDefinitions.AmpereSecond},
            {"ChargeRoi3", ItemTypes.CurrentRoi3, UnitDefinitions.AmpereSecond},
            {"ChargePerPulse", ItemTypes.CurrentPerPulse, UnitDefinitions.AmpereSecond},
            {"ChargePerPulseRoi1", ItemTypes.CurrentPerPulseRoi1, UnitDefinitions.AmpereSecond},
            {"ChargePerPulseRoi2", ItemTypes.CurrentPerPulseRoi2, UnitDefinitions.AmpereSecond},
            {"ChargePerPulseRoi3", ItemTypes.CurrentPerPulseRoi3, UnitDefinitions.AmpereSecond},
            {"ConnectionType", ItemTypes.ConnectionType, StandardUnits.Empty},
            {"ControllerVersion", ItemTypes.NuggetControllerVersion, StandardUnits.Empty},
            {"Current", ItemTypes.CurrentRate, StandardUnits.Ampere},
            {"CurrentPerPulse", ItemTypes.CurrentRatePerPulse, StandardUnits.Ampere},
            {"CurrentRoi1", ItemTypes.CurrentRateRoi1, StandardUnits.Ampere},
            {"CurrentRoi2", ItemTypes.CurrentRateRoi2, StandardUnits.Ampere},
            {"CurrentRoi3", ItemTypes.CurrentRateRoi3, StandardUnits.Ampere},
            {"CurrentWave", ItemTypes.CurrentWave, StandardUnits.Ampere},
            {"DapByMaChargeRatio", ItemTypes.DoseAreaProductPermAs, UnitDefinitions.GraySquareMeterPermAs},
            {"DapByMaChargeRatioRoi1", ItemTypes.DoseAreaProductPermAsRoi1, UnitDefinitions.GraySquareMeterPermAs},
            {"DapByMaChargeRatioRoi2", ItemTypes.DoseAreaProductPermAsRoi2, UnitDefinitions.GraySquareMeterPermAs},
            {"DapByMaChargeRatioRoi3", ItemTypes.DoseAreaProductPermAsRoi3, UnitDefinitions.GraySquareMeterPermAs},
            {"DateTime", ItemTypes.StartTime, StandardUnits.Empty},
            {"Description", ItemTypes.Description, StandardUnits.Empty},
            {"Dose", ItemTypes.Dose, StandardUnits.Gray},
            {"DoseAreaProduct", ItemTypes.DoseAreaProduct, UnitDefinitions.GraySquareMeter},
            {"DoseAreaProductPerPulse", ItemTypes.DoseAreaProductPerPulse, UnitDefinitions.GraySquareMeter},
            {"DoseAreaProductPerPulseRoi1", ItemTypes.DoseAreaProductPerPulseRoi1, UnitDefinitions.GraySquareMeter},
            {"DoseAreaProductPerPulseRoi2", ItemTypes.DoseAreaProductPerPulseRoi2, UnitDefinitions.GraySquareMeter},
            {"DoseAreaProductPerPulseRoi3", ItemTypes.DoseAreaProductPerPulseRoi3, UnitDefinitions.GraySquareMeter},
            {"DoseAreaProductRate", ItemTypes.DoseAreaProductRate, UnitDefinitions.GraySquareMeterPerSecond},
            {"DoseAreaProductRateHold", ItemTypes.DoseAreaProductRateHold, UnitDefinitions.GraySquareMeterPerSecond},
            {"DoseAreaProductRateRoi1", ItemTypes.DoseAreaProductRateRoi1, UnitDefinitions.GraySquareMeterPerSecond},
            {"DoseAreaProductRateRoi2", ItemTypes.DoseAreaProductRateRoi2, UnitDefinitions.GraySquareMeterPerSecond},
            {"DoseAreaProductRateRoi3", ItemTypes.DoseAreaProductRateRoi3, UnitDefinitions.GraySquareMeterPerSecond},
            {"DoseAreaProductRateWave", ItemTypes.DoseAreaProductRateWave, UnitDefinitions.GraySquareMeterPerSecond},
            {"DoseAreaProductRoi1", ItemTypes.DoseAreaProductRoi1, UnitDefinitions.GraySquareMeter},
            {"DoseAreaProductRoi2", ItemTypes.DoseAreaProductRoi2, UnitDefinitions.GraySquareMeter},
            {"DoseAreaProductRoi3", ItemTypes.DoseAreaProductRoi3, UnitDefinitions.GraySquareMeter},
            {"DoseByMaChargeRatio", ItemTypes.DosePermAs, UnitDefinitions.GrayPerMilliAs},
            {"DoseByMaChargeRatioRoi1", ItemTypes.DosePermAsRoi1, UnitDefinitions.GrayPerMilliAs},
            {"DoseByMaChargeRatioRoi2", ItemTypes.DosePermAsRoi2, UnitDefinitions.GrayPerMilliAs},
            {"DoseByMaChargeRatioRoi3", ItemTypes.DosePermAsRoi3, UnitDefinitions.GrayPerMilliAs},
            {"DoseLengthProduct", ItemTypes.DoseLengthProduct, UnitDefinitions.GrayMeter},
            {"DoseLengthProductByMaChargeRatio", ItemTypes.DoseLengthProductPermAs, UnitDefinitions.GrayMeterPermAs},
            {"DoseLengthProductByMaChargeRatioRoi1", ItemTypes.DoseLengthProductPermAsRoi1, UnitDefinitions.GrayMeterPermAs},
            {"DoseLengthProductByMaChargeRatioRoi2", ItemTypes.DoseLengthProductPermAsRoi2, UnitDefinitions.GrayMeterPermAs},
            {"DoseLengthProductByMaChargeRatioRoi3", ItemTypes.DoseLengthProductPermAsRoi3, UnitDefinitions.GrayMeterPermAs},
            {"DoseLengthProductPerPulse", ItemTypes.DoseLengthProductPerPulse, UnitDefinitions.GrayMeter},
            {"DoseLengthProductPerPulseRoi1", ItemTypes.DoseLengthProductPerPulseRoi1, UnitDefinitions.GrayMeter},
            {"DoseLengthProductPerPulseRoi2", ItemTypes.DoseLengthProductPerPulseRoi2, UnitDefinitions.GrayMeter},
            {"DoseLengthProductPerPulseRoi3", ItemTypes.DoseLengthProductPerPulseRoi3, UnitDefinitions.GrayMeter},
            {"DoseLengthProductRate", ItemTypes.DoseLengthProductRate, UnitDefinitions.GrayMeterPerSecond},
            {"DoseLengthProductRateRoi1", ItemTypes.DoseLengthProductRateRoi1, UnitDefinitions.GrayMeterPerSecond},
            {"DoseLengthProductRateRoi2", ItemTypes.DoseLengthProductRateRoi2, UnitDefinitions.GrayMeterPerSecond},
            {"DoseLengthProductRateRoi3", ItemTypes.DoseLengthProductRateRoi3, UnitDefinitions.GrayMeterPerSecond},
            {"DoseLengthProductRateWave", ItemTypes.DoseLengthProductRateWave, UnitDefinitions.GrayMeterPerSecond},
            {"DoseLengthProductRoi1", ItemTypes.DoseLengthProductRoi1, UnitDefinitions.GrayMeter},
            {"DoseLengthProductRoi2", ItemTypes.DoseLengthProductRoi2, UnitDefinitions.GrayMeter},
            {"DoseLengthProductRoi3", ItemTypes.DoseLengthProductRoi3, UnitDefinitions.GrayMeter},
            {"DosePerPulse", ItemTypes.DosePerPulse, StandardUnits.Gray},
            {"DosePerPulseRoi1", ItemTypes.DosePerPulseRoi1, StandardUnits.Gray},
            {"DosePerPulseRoi2", ItemTypes.DosePerPulseRoi2, StandardUnits.Gray},
            {"DosePerPulseRoi3", ItemTypes.DosePerPulseRoi3, StandardUnits.Gray},
            {"DoseRoi1", ItemTypes.DoseRoi1, StandardUnits.Gray},
            {"DoseRoi2", ItemTypes.DoseRoi2, StandardUnits.Gray},
            {"DoseRoi3", ItemTypes.DoseRoi3, StandardUnits.Gray},
            {"Duration", ItemTypes.Duration, StandardUnits.Second},
            {"DurationRoi1", ItemTypes.DurationRoi1, StandardUnits.Second},
            {"DurationRoi2", ItemTypes.DurationRoi2, StandardUnits.Second},
            {"DurationRoi3", ItemTypes.DurationRoi3, StandardUnits.Second},
            {"EndDelaySeconds", ItemTypes.EndOfExposureDelay, StandardUnits.Second},
            {"ExtraAl", ItemTypes.ExtraAl, StandardUnits.Empty},
            {"Filt", ItemTypes.Filtration, StandardUnits.Meter},
            {"FiltHigh", ItemTypes.FiltrationIsTooHigh, StandardUnits.Empty},
            {"FiltHigh:1", ItemTypes.FiltrationIsTooHighRoi1, StandardUnits.Empty},
            {"FiltHigh:2", ItemTypes.FiltrationIsTooHighRoi2, StandardUnits.Empty},
            {"FiltHigh:3", ItemTypes.FiltrationIsTooHighRoi3, StandardUnits.Empty},
            {"FiltHold", ItemTypes.FiltrationHold, StandardUnits.Meter},
            {"FiltLow", ItemTypes.FiltrationIsTooLow, StandardUnits.Empty},
            {"FiltLow:1", ItemTypes.FiltrationIsTooLowRoi1, StandardUnits.Empty},
            {"FiltLow:2", ItemTypes.FiltrationIsTooLowRoi2, StandardUnits.Empty},
            {"FiltLow:3", ItemTypes.FiltrationIsTooLowRoi3, StandardUnits.Empty},
            {"FiltRoi1", ItemTypes.FiltrationRoi1, StandardUnits.Meter},
            {"FiltRoi2", ItemTypes.FiltrationRoi2, StandardUnits.Meter},
            {"FiltRoi3", ItemTypes.FiltrationRoi3, StandardUnits.Meter},
            {"FirmwareVersion", ItemTypes.FirmwareVersion, StandardUnits.Empty},
            {"FwhmSeconds", ItemTypes.FullWidthHalfMax, StandardUnits.Second},
            {"HardwareVersion", ItemTypes.HardwareVersion, StandardUnits.Empty},
            {"HasProfileRoi", ItemTypes.HasProfileRoi, StandardUnits.Empty},
            {"Hvl", ItemTypes.HVL, StandardUnits.Meter},
            {"HvlHold", ItemTypes.HVLHold, StandardUnits.Meter},
            {"HvlRoi1", ItemTypes.HVLRoi1, StandardUnits.Meter},
            {"HvlRoi2", ItemTypes.HVLRoi2, StandardUnits.Meter},
            {"HvlRoi3", ItemTypes.HVLRoi3, StandardUnits.Meter},
            {"Id", ItemTypes.NuggetRawId, StandardUnits.Empty},
            {"Illuminance", ItemTypes.IlluminanceRate, StandardUnits.Lux},
            {"IlluminanceRoi1", ItemTypes.IlluminanceRateRoi1, StandardUnits.Lux},
            {"IlluminanceRoi2", ItemTypes.IlluminanceRateRoi2, StandardUnits.Lux},
            {"IlluminanceRoi3", ItemTypes.IlluminanceRateRoi3, StandardUnits.Lux},
            {"ImageVersion", ItemTypes.ImageVersion, StandardUnits.Empty},
            {"IsComboModeEnabled", ItemTypes.IsComboModeEnabled, StandardUnits.Empty},
            {"IsDdEnabled", ItemTypes.IsDDEnabled, StandardUnits.Empty},
            {"IsDpOrDlEnabled", ItemTypes.IsDAPModeEnabled, StandardUnits.Empty},
            {"IsExtendedMeasurementMode", ItemTypes.IsExtendedMeasurementMode, StandardUnits.Empty},
            {"IsFiltOutOfRange", ItemTypes.FiltrationIsOutOfRange, StandardUnits.Empty},
            {"IsIcEnabled", ItemTypes.IsICEnabled, StandardUnits.Empty},
            {"IsLongerThanWaveBuffer", ItemTypes.IsLongerThanWaveBuffer, StandardUnits.Empty},
            {"IsMaEnabled", ItemTypes.IsMAEnabled, StandardUnits.Empty},
            {"IsMeasurementTooShort", ItemTypes.MeasurementTooShort, StandardUnits.Empty},
            {"IsOutOfRange", ItemTypes.DeltaSigmaSignalBad, StandardUnits.Empty},
            {"IsPartialMeasurement", ItemTypes.PartialMeasurement, StandardUnits.Empty},
            {"IsPrePulseDetectionEnabled", ItemTypes.PrePulseDetectionEnabled, StandardUnits.Empty},
            {"IsPresent", ItemTypes.SensorIsPresent, StandardUnits.Empty},
            {"IsPulsed", ItemTypes.IsPulsed, StandardUnits.Empty},
            {"IsRawReanalyzeEnabled", ItemTypes.RawReanalyzeIsEnabled, StandardUnits.Empty},
            {"IsRawReplayEnabled", ItemTypes.RawReplayIsEnabled, StandardUnits.Empty},
            {"IsSignalTooLow", ItemTypes.SignalIsTooLow, StandardUnits.Empty},
            {"IsSlowRiseWaveModeEnabled", ItemTypes.IsSlowRiseWaveModeEnabled, StandardUnits.Empty},
            {"IsVoltageOutOfRange", ItemTypes.AveragekVIsOutOfRange, StandardUnits.Empty},
            {"IsWaveModeOn", ItemTypes.IsWaveModeEnabled, StandardUnits.Empty},
            {"IsWaveTooNoisyForPulseDetection", ItemTypes.IsWaveTooNoisyForPulseDetection, StandardUnits.Empty},
            {"IterationsHaveMaxed", ItemTypes.KVIterationsReachedMaxLimit, StandardUnits.Empty},
            {"KvHigh", ItemTypes.KVIsTooHigh, StandardUnits.Empty},
            {"KvHigh:1", ItemTypes.KVIsTooHighRoi1, StandardUnits.Empty},
            {"KvHigh:2", ItemTypes.KVIsTooHighRoi2, StandardUnits.Empty},
            {"KvHigh:3", ItemTypes.KVIsTooHighRoi3, StandardUnits.Empty},
            {"KvLow", ItemTypes.KVIsTooLow, StandardUnits.Empty},
            {"KvLow:1", ItemTypes.KVIsTooLowRoi1, StandardUnits.Empty},
            {"KvLow:2", ItemTypes.KVIsTooLowRoi2, StandardUnits.Empty},
            {"KvLow:3", ItemTypes.KVIsTooLowRoi3, StandardUnits.Empty},
            {"KvpLow", ItemTypes.KVPIsTooLow, StandardUnits.Empty},
            {"KvpLow:1", ItemTypes.KVPIsTooLowRoi1, StandardUnits.Empty},
            {"KvpLow:2", ItemTypes.KVPIsTooLowRoi2, StandardUnits.Empty},
            {"KvpLow:3", ItemTypes.KVPIsTooLowRoi3, StandardUnits.Empty},
            {"KvpPpvLow", ItemTypes.KVPPVISTooLow, StandardUnits.Empty},
            {"KvpPpvLow:1", ItemTypes.KVPPVISTooLowRoi1, StandardUnits.Empty},
            {"KvpPpvLow:2", ItemTypes.KVPPVISTooLowRoi2, StandardUnits.Empty},
            {"KvpPpvLow:3", ItemTypes.KVPPVISTooLowRoi3, StandardUnits.Empty},
            {"LibraryProfileId", ItemTypes.LibraryProfileId, StandardUnits.Empty},
            {"LibraryProfileLabel", ItemTypes.LibraryProfileLabel, StandardUnits.Empty},
            {"LibraryProfileLabelLong", ItemTypes.LibraryProfileLabelLong, StandardUnits.Empty},
            {"LowDoseMode", ItemTypes.IsLowDoseMode, StandardUnits.Empty},
            {"LowDoseMode:1", ItemTypes.IsLowDoseModeRoi1, StandardUnits.Empty},
            {"LowDoseMode:2", ItemTypes.IsLowDoseModeRoi2, StandardUnits.Empty},
            {"LowDoseMode:3", ItemTypes.IsLowDoseModeRoi3, StandardUnits.Empty},
            {"Luminance", ItemTypes.LuminanceRate, UnitDefinitions.CandelaPerSquareMeter},
            {"LuminanceRoi1", ItemTypes.LuminanceRateRoi1, UnitDefinitions.CandelaPerSquareMeter},
            {"LuminanceRoi2", ItemTypes.LuminanceRateRoi2, UnitDefinitions.CandelaPerSquareMeter},
            {"LuminanceRoi3", ItemTypes.LuminanceRateRoi3, UnitDefinitions.CandelaPerSquareMeter},
            {"ManualProfileName", ItemTypes.DeprecatedManualProfileFileName, StandardUnits.Empty},
            {"MaxCurrent", ItemTypes.CurrentRateMax, StandardUnits.Ampere},
            {"MaxRate", ItemTypes.DoseRateMax, StandardUnits.GrayPerSecond},
            {"MaxVoltage", ItemTypes.KVMaximum, StandardUnits.Volt},
            {"MeasurementKernelVersion", ItemTypes.EngineVersion, StandardUnits.Empty},
            {"MeasurementMode", ItemTypes.MeasurementMode, StandardUnits.Empty},
            {"MeasurementProfileFilePath", ItemTypes.MeasurementProfileFilePath, StandardUnits.Empty},
            {"MeasurementProfileFileName", ItemTypes.MeasurementProfileName, StandardUnits.Empty},
            {"MinCurrent", ItemTypes.CurrentRateMin, StandardUnits.Ampere},
            {"MinRate", ItemTypes.DoseRateMin, StandardUnits.GrayPerSecond},
            {"MinVoltage", ItemTypes.KVMinimum, StandardUnits.Volt},
            {"ModuleType", ItemTypes.Type, StandardUnits.Empty},
            {"NoPaddle", ItemTypes.NoPaddle, StandardUnits.Empty},
            {"NuggetName", ItemTypes.NuggetName, StandardUnits.Empty},
            {"NuggetVersion", ItemTypes.NuggetVersion, StandardUnits.Empty},
            {"OutOfRange", ItemTypes.IsOutOfRange, StandardUnits.Empty},
            {"OverallCurrent", ItemTypes.OverallCurrentRate, StandardUnits.Ampere},
            {"OverallDoseAreaProductRate", ItemTypes.OverallDoseAreaProductRate, UnitDefinitions.GraySquareMeterPerSecond},
            {"OverallDoseLengthProductRate", ItemTypes.OverallDoseLengthProductRate, UnitDefinitions.GrayMeterPerSecond},
            {"OverallRate", ItemTypes.OverallDoseRate, StandardUnits.GrayPerSecond},
            {"PracticalPeakVoltage", ItemTypes.KVPPV, StandardUnits.Volt},
            {"PracticalPeakVoltageRoi1", ItemTypes.KVPPVRoi1, StandardUnits.Volt},
            {"PracticalPeakVoltageRoi2", ItemTypes.KVPPVRoi2, StandardUnits.Volt},
            {"PracticalPeakVoltageRoi3", ItemTypes.KVPPVRoi3, StandardUnits.Volt},
            {"PrepulseDuration", ItemTypes.PrePulseDuration, StandardUnits.Second},
            {"PrepulseDurationRoi1", ItemTypes.PrePulseDurationRoi1, StandardUnits.Second},
            {"PrepulseDurationRoi2", ItemTypes.PrePulseDurationRoi2, StandardUnits.Second},
            {"PrepulseDurationRoi3", ItemTypes.PrePulseDurationRoi3, StandardUnits.Second},
            {"ProfileLibraryVersion", ItemTypes.ProfileLibraryVersion, StandardUnits.Empty},
            {"PulseCount", ItemTypes.PulseCount, StandardUnits.Empty},
            {"PulseDuration", ItemTypes.PulseAverageDuration, StandardUnits.Second},
            {"PulseDurationRoi1", ItemTypes.PulseAverageDurationRoi1, StandardUnits.Second},
            {"PulseDurationRoi2", ItemTypes.PulseAverageDurationRoi2, StandardUnits.Second},
            {"PulseDurationRoi3", ItemTypes.PulseAverageDurationRoi3, StandardUnits.Second},
            {"PulseFrequency", ItemTypes.PulseRate, StandardUnits.Hertz},
            {"PulseFrequencyRoi1", ItemTypes.PulseRateRoi1, StandardUnits.Hertz},
            {"PulseFrequencyRoi2", ItemTypes.PulseRateRoi2, StandardUnits.Hertz},
            {"PulseFrequencyRoi3", ItemTypes.PulseRateRoi3, StandardUnits.Hertz},
            {"Rate", ItemTypes.DoseRate, StandardUnits.GrayPerSecond},
            {"RateHold", ItemTypes.DoseRateHold, StandardUnits.GrayPerSecond},
            {"RateRoi1", ItemTypes.DoseRateRoi1, StandardUnits.GrayPerSecond},
            {"RateRoi2", ItemTypes.DoseRateRoi2, StandardUnits.GrayPerSecond},
            {"RateRoi3", ItemTypes.DoseRateRoi3, StandardUnits.GrayPerSecond},
            {"RateWave", ItemTypes.DoseRateWave, StandardUnits.GrayPerSecond},
            {"RawRecordingFileId", ItemTypes.RawDataFileName, StandardUnits.Empty},
            {"RawReplayFilePath", ItemTypes.RawReplayFile, StandardUnits.Empty},
            {"RoiTooNarrow", ItemTypes.RoiIsTooNarrow, StandardUnits.Empty},
            {"RoiTooNarrow:1", ItemTypes.RoiIsTooNarrowRoi1, StandardUnits.Empty},
            {"RoiTooNarrow:2", ItemTypes.RoiIsTooNarrowRoi2, StandardUnits.Empty},
            {"RoiTooNarrow:3", ItemTypes.RoiIsTooNarrowRoi3, StandardUnits.Empty},
            {"Serial", ItemTypes.Serial, StandardUnits.Empty},
            {"StartSecondRoi1", ItemTypes.StartTimeRoi1, StandardUnits.Second},
            {"StartSecondRoi2", ItemTypes.StartTimeRoi2, StandardUnits.Second},
            {"StartSecondRoi3", ItemTypes.StartTimeRoi3, StandardUnits.Second},
            {"StopSecondRoi1", ItemTypes.EndTimeRoi1, StandardUnits.Second},
            {"StopSecondRoi2", ItemTypes.EndTimeRoi2, StandardUnits.Second},
            {"StopSecondRoi3", ItemTypes.EndTimeRoi3, StandardUnits.Second},
            {"Temp", ItemTypes.Temperature, StandardUnits.Celsius},
            {"TempOutOfRange", ItemTypes.TemperatureIsOutOfRange, StandardUnits.Empty},
            {"TotalPulseCount", ItemTypes.TotalPulseCount, StandardUnits.Empty},
            {"TotalPulseCountRoi1", ItemTypes.TotalPulseCountRoi1, StandardUnits.Empty},
            {"TotalPulseCountRoi2", ItemTypes.TotalPulseCountRoi2, StandardUnits.Empty},
            {"TotalPulseCountRoi3", ItemTypes.TotalPulseCountRoi3, StandardUnits.Empty},
            {"TriggerLevel", ItemTypes.TriggerLevel, StandardUnits.Empty},
            {"TriggerSource", ItemTypes.TriggerSensor, StandardUnits.Empty},
            {"TypeAndSerial", ItemTypes.SensorID, StandardUnits.Empty},
            {"UseDpAsIc", ItemTypes.UseDapAsIcForQuickStart, StandardUnits.Empty},
            {"UseDlAsIc", ItemTypes.UseDlpAsIcForQuickStart, StandardUnits.Empty},
            {"VoltageSeconds", ItemTypes.KVSecond, UnitDefinitions.VoltSecond},
            {"VoltageWave", ItemTypes.KVWave, StandardUnits.Volt},
            {"WasLowDoseModeUsed", ItemTypes.WasLowDoseModeUsed, StandardUnits.Empty},
            {"WasPrepulseDetected", ItemTypes.PrePulseDetected, StandardUnits.Empty},
            {"WasPrepulseDetectedRoi1", ItemTypes.PrePulseDetectedRoi1, StandardUnits.Empty},
            {"WasPrepulseDetectedRoi2", ItemTypes.PrePulseDetectedRoi2, StandardUnits.Empty},
            {"WasPrepulseDetectedRoi3", ItemTypes.PrePulseDetectedRoi3, StandardUnits.Empty},
            {"WifiMac", ItemTypes.NuggetWifiMac, StandardUnits.Empty},
            {"WifiVersion", ItemTypes.NuggetWifiVersion, StandardUnits.Empty}
        }

        ' This runs only after the whole From list has been added, because it copies whatever
        ' entries Me holds at that moment. Calling it before the initializer would leave the
        ' reverse map empty. It goes through _singleton because the method belongs to the
        ' instance, not to the shared members.
        _singleton.PopulateItemKeyFromItemTypeDictionary()
    End Sub

    ''' <summary>
    ''' Returns the dictionary key when passed in an item type.
    ''' </summary>
    ''' <param name="itemType"></param>
    Public Function GetItemTypeKey(itemType As ItemType) As String
        ' Looks the item type up in the reverse map with the indexer, so an item type that has no
        ' name in the table throws KeyNotFoundException instead of returning Nothing. For example,
        ' GetItemTypeKey(ItemTypes.HVL) returns "Hvl", and
        ' GetItemTypeKey(ItemTypes.KVIsTooHighRoi2) returns "KvHigh:2". On an instance whose
        ' reverse map was never filled, every item type throws the same exception.
        Return _itemKeyFromItemTypeDictionary(itemType)
    End Function

    ''' <summary>
    ''' A three-argument overload that exists so the collection initializer in CreateStandard can
    ''' list bare type and unit values. It is private, but the inherited public Add(key, value), the
    ''' indexer setter and Remove stay callable on Default. Entries changed through those members
    ''' after the build never reach the reverse map, so GetItemTypeKey does not see them.
    ''' </summary>
    Private Overloads Sub Add(key As String, type As ItemType, unit As AtomUnit)
        ' Wraps the two parts in a new TypeAndUnit for each entry. The forward dictionary stores
        ' these TypeAndUnit objects, and PopulateItemKeyFromItemTypeDictionary later reads their
        ' ItemType property.
        Dim newEntry As New TypeAndUnit(type, unit)
        ' Dictionary.Add rejects a key that is already present with ArgumentException and a
        ' Nothing key with ArgumentNullException. So each name in the standard list must be
        ' distinct, and it is compared exactly by the default string comparer.
        MyBase.Add(key, newEntry)
    End Sub

    ''' <summary>
    ''' Builds the reverse lookup that GetItemTypeKey uses, with one name for each ItemType. It
    ''' reads the current contents of the dictionary, so it has to run after all entries are in.
    ''' Only CreateStandard calls it.
    ''' </summary>
    Private Sub PopulateItemKeyFromItemTypeDictionary()
        ' Iterating Me enumerates the inherited dictionary as KeyValuePair(Of String,
        ' TypeAndUnit). The key is the field name and the value holds the ItemType.
        For Each entry In Me
            ' Add, rather than indexer assignment, means that two names mapped to the same
            ' ItemType make this throw ArgumentException. So each ItemType may appear only once in
            ' the standard list. With indexer assignment the later name would silently replace the
            ' earlier one, and GetItemTypeKey would return a different string from the one first
            ' listed.
            _itemKeyFromItemTypeDictionary.Add(entry.Value.ItemType, entry.Key)
        Next
    End Sub

#End Region

End Class
