Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class Labels

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Talbelia.Devices.Labels", GetType(Labels).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property AccuGoldDevice() As String
            Get
                Return ResourceManager.GetString("AccuGoldDevice", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeAirPressure() As String
            Get
                Return ResourceManager.GetString("ItemTypeAirPressure", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeAirPressureIsFromDigitizer() As String
            Get
                Return ResourceManager.GetString("ItemTypeAirPressureIsFromDigitizer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeAirPressureIsOutOfRange() As String
            Get
                Return ResourceManager.GetString("ItemTypeAirPressureIsOutOfRange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeApplicationInformalVersion() As String
            Get
                Return ResourceManager.GetString("ItemTypeApplicationInformalVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeApplicationVersion() As String
            Get
                Return ResourceManager.GetString("ItemTypeApplicationVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeAverage() As String
            Get
                Return ResourceManager.GetString("ItemTypeAverage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeAveragekVIsOutOfRange() As String
            Get
                Return ResourceManager.GetString("ItemTypeAveragekVIsOutOfRange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeBackgroundThreshold() As String
            Get
                Return ResourceManager.GetString("ItemTypeBackgroundThreshold", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCalibrationDate() As String
            Get
                Return ResourceManager.GetString("ItemTypeCalibrationDate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCalibrationGuid() As String
            Get
                Return ResourceManager.GetString("ItemTypeCalibrationGuid", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCalibrationLab() As String
            Get
                Return ResourceManager.GetString("ItemTypeCalibrationLab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCalibrationName() As String
            Get
                Return ResourceManager.GetString("ItemTypeCalibrationName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCalibrationReport() As String
            Get
                Return ResourceManager.GetString("ItemTypeCalibrationReport", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCalibrationTitle() As String
            Get
                Return ResourceManager.GetString("ItemTypeCalibrationTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCategoryFlag() As String
            Get
                Return ResourceManager.GetString("ItemTypeCategoryFlag", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCategoryHardware() As String
            Get
                Return ResourceManager.GetString("ItemTypeCategoryHardware", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCategoryMain() As String
            Get
                Return ResourceManager.GetString("ItemTypeCategoryMain", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCategorySetting() As String
            Get
                Return ResourceManager.GetString("ItemTypeCategorySetting", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCategoryUser() As String
            Get
                Return ResourceManager.GetString("ItemTypeCategoryUser", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCategoryWave() As String
            Get
                Return ResourceManager.GetString("ItemTypeCategoryWave", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCorrectionGuid() As String
            Get
                Return ResourceManager.GetString("ItemTypeCorrectionGuid", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCorrectionName() As String
            Get
                Return ResourceManager.GetString("ItemTypeCorrectionName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCurrent() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrent", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCurrentRate() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCurrentRateMax() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentRateMax", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCurrentRateMin() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentRateMin", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCurrentWave() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentWave", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDeltaSigmaSignalBad() As String
            Get
                Return ResourceManager.GetString("ItemTypeDeltaSigmaSignalBad", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDeltaSigmaSignalWorse() As String
            Get
                Return ResourceManager.GetString("ItemTypeDeltaSigmaSignalWorse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDescription() As String
            Get
                Return ResourceManager.GetString("ItemTypeDescription", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDose() As String
            Get
                Return ResourceManager.GetString("ItemTypeDose", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDosePermAs() As String
            Get
                Return ResourceManager.GetString("ItemTypeDosePermAs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDosePerPulse() As String
            Get
                Return ResourceManager.GetString("ItemTypeDosePerPulse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDosePerTotalDose() As String
            Get
                Return ResourceManager.GetString("ItemTypeDosePerTotalDose", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRate() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypedoseRateAndTimeMissingForWaveModeOff() As String
            Get
                Return ResourceManager.GetString("ItemTypedoseRateAndTimeMissingForWaveModeOff", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRateAverage() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRateAverage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRateMax() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRateMax", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRateMin() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRateMin", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRateWave() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRateWave", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatio() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatio", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioAgmsByDD() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioAgmsByDD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioAgmsByIC() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioAgmsByIC", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByAgms() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByAgms", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByIC() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByIC", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioDiodeDose() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDiodeDose", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioICByAgms() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioICByAgms", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioICByDD() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioICByDD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioIonChamberDose() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioIonChamberDose", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioKvDose() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioKvDose", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDriverVersion() As String
            Get
                Return ResourceManager.GetString("ItemTypeDriverVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDuration() As String
            Get
                Return ResourceManager.GetString("ItemTypeDuration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDynamicPulseThreshold() As String
            Get
                Return ResourceManager.GetString("ItemTypeDynamicPulseThreshold", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeEmpty() As String
            Get
                Return ResourceManager.GetString("ItemTypeEmpty", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeEndOfExposureDelay() As String
            Get
                Return ResourceManager.GetString("ItemTypeEndOfExposureDelay", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeEngineVersion() As String
            Get
                Return ResourceManager.GetString("ItemTypeEngineVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeErrorMessage() As String
            Get
                Return ResourceManager.GetString("ItemTypeErrorMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltration() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationIsOutOfRange() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationIsOutOfRange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFirmwareVersion() As String
            Get
                Return ResourceManager.GetString("ItemTypeFirmwareVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeHideCalibrationTitle() As String
            Get
                Return ResourceManager.GetString("ItemTypeHideCalibrationTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeHVL() As String
            Get
                Return ResourceManager.GetString("ItemTypeHVL", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIlluminanceIntegral() As String
            Get
                Return ResourceManager.GetString("ItemTypeIlluminanceIntegral", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIlluminanceRate() As String
            Get
                Return ResourceManager.GetString("ItemTypeIlluminanceRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIlluminanceWave() As String
            Get
                Return ResourceManager.GetString("ItemTypeIlluminanceWave", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsDynamicStopTriggerEnabled() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsDynamicStopTriggerEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsFreeRun() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsFreeRun", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsWaveModeEnabled() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsWaveModeEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVAverage() As String
            Get
                Return ResourceManager.GetString("ItemTypekVAverage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKVDuration() As String
            Get
                Return ResourceManager.GetString("ItemTypeKVDuration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftAveragekV() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftAveragekV", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftInsufficientPoints() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftInsufficientPoints", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftkVp() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftkVp", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftPeakRippleFrequency() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftPeakRippleFrequency", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftPulseRepitionFrequency() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftPulseRepitionFrequency", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftRMSkVNoise() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftRMSkVNoise", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftTimeCompressionFactor() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftTimeCompressionFactor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftTooManyDropOuts() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftTooManyDropOuts", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftZeroToPeakRipple() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftZeroToPeakRipple", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVIterationsReachedMaxLimit() As String
            Get
                Return ResourceManager.GetString("ItemTypekVIterationsReachedMaxLimit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKVMaximum() As String
            Get
                Return ResourceManager.GetString("ItemTypeKVMaximum", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKVMinimum() As String
            Get
                Return ResourceManager.GetString("ItemTypeKVMinimum", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVPPV() As String
            Get
                Return ResourceManager.GetString("ItemTypekVPPV", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVSpectrum() As String
            Get
                Return ResourceManager.GetString("ItemTypekVSpectrum", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVWave() As String
            Get
                Return ResourceManager.GetString("ItemTypekVWave", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeLuminanceIntegral() As String
            Get
                Return ResourceManager.GetString("ItemTypeLuminanceIntegral", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeLuminanceRate() As String
            Get
                Return ResourceManager.GetString("ItemTypeLuminanceRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeLuminanceWave() As String
            Get
                Return ResourceManager.GetString("ItemTypeLuminanceWave", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeMainSignalDuration() As String
            Get
                Return ResourceManager.GetString("ItemTypeMainSignalDuration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeMaximum() As String
            Get
                Return ResourceManager.GetString("ItemTypeMaximum", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeMeasurementTooShort() As String
            Get
                Return ResourceManager.GetString("ItemTypeMeasurementTooShort", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeMinimum() As String
            Get
                Return ResourceManager.GetString("ItemTypeMinimum", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeModality() As String
            Get
                Return ResourceManager.GetString("ItemTypeModality", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePeakAverage() As String
            Get
                Return ResourceManager.GetString("ItemTypePeakAverage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePostMainSignalInterval() As String
            Get
                Return ResourceManager.GetString("ItemTypePostMainSignalInterval", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePreMainSignalInterval() As String
            Get
                Return ResourceManager.GetString("ItemTypePreMainSignalInterval", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePrePulseDetected() As String
            Get
                Return ResourceManager.GetString("ItemTypePrePulseDetected", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePrePulseDetectionEnabled() As String
            Get
                Return ResourceManager.GetString("ItemTypePrePulseDetectionEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePrePulseDuration() As String
            Get
                Return ResourceManager.GetString("ItemTypePrePulseDuration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePrePulseTimeInterval() As String
            Get
                Return ResourceManager.GetString("ItemTypePrePulseTimeInterval", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseAverage() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseAverage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseAverageDuration() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseAverageDuration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseAverageMax() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseAverageMax", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseCount() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseCount", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseDutyCycle() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseDutyCycle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseList() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseList", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseRate() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseRepetitionPeriod() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseRepetitionPeriod", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeSensorID() As String
            Get
                Return ResourceManager.GetString("ItemTypeSensorID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeSerial() As String
            Get
                Return ResourceManager.GetString("ItemTypeSerial", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeSignalIsTooLow() As String
            Get
                Return ResourceManager.GetString("ItemTypeSignalIsTooLow", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeStartTime() As String
            Get
                Return ResourceManager.GetString("ItemTypeStartTime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeSuppressWave() As String
            Get
                Return ResourceManager.GetString("ItemTypeSuppressWave", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTemperature() As String
            Get
                Return ResourceManager.GetString("ItemTypeTemperature", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTemperatureIsFromDigitizer() As String
            Get
                Return ResourceManager.GetString("ItemTypeTemperatureIsFromDigitizer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTemperatureIsOutOfRange() As String
            Get
                Return ResourceManager.GetString("ItemTypeTemperatureIsOutOfRange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTotalDose() As String
            Get
                Return ResourceManager.GetString("ItemTypeTotalDose", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTotalDosePerDose() As String
            Get
                Return ResourceManager.GetString("ItemTypeTotalDosePerDose", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTotalDuration() As String
            Get
                Return ResourceManager.GetString("ItemTypeTotalDuration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTotalPulseCount() As String
            Get
                Return ResourceManager.GetString("ItemTypeTotalPulseCount", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTriggerLevel() As String
            Get
                Return ResourceManager.GetString("ItemTypeTriggerLevel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTriggerSensor() As String
            Get
                Return ResourceManager.GetString("ItemTypeTriggerSensor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTriggerSource() As String
            Get
                Return ResourceManager.GetString("ItemTypeTriggerSource", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTubeAnode() As String
            Get
                Return ResourceManager.GetString("ItemTypeTubeAnode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTubeFilter() As String
            Get
                Return ResourceManager.GetString("ItemTypeTubeFilter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeType() As String
            Get
                Return ResourceManager.GetString("ItemTypeType", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeUserComments() As String
            Get
                Return ResourceManager.GetString("ItemTypeUserComments", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeUserDuration() As String
            Get
                Return ResourceManager.GetString("ItemTypeUserDuration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeUserkV() As String
            Get
                Return ResourceManager.GetString("ItemTypeUserkV", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeUserLocation() As String
            Get
                Return ResourceManager.GetString("ItemTypeUserLocation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeUsermA() As String
            Get
                Return ResourceManager.GetString("ItemTypeUsermA", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeUsermAs() As String
            Get
                Return ResourceManager.GetString("ItemTypeUsermAs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeUserSDD() As String
            Get
                Return ResourceManager.GetString("ItemTypeUserSDD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeVoltage() As String
            Get
                Return ResourceManager.GetString("ItemTypeVoltage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeVoltageIntegral() As String
            Get
                Return ResourceManager.GetString("ItemTypeVoltageIntegral", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeVoltageWave() As String
            Get
                Return ResourceManager.GetString("ItemTypeVoltageWave", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeWaveBandwidthFilterHertz() As String
            Get
                Return ResourceManager.GetString("ItemTypeWaveBandwidthFilterHertz", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeWaveWarningMessage() As String
            Get
                Return ResourceManager.GetString("ItemTypeWaveWarningMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SensorTypeAux() As String
            Get
                Return ResourceManager.GetString("SensorTypeAux", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SensorTypeDigitizer() As String
            Get
                Return ResourceManager.GetString("SensorTypeDigitizer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SensorTypeDoseDiode() As String
            Get
                Return ResourceManager.GetString("SensorTypeDoseDiode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SensorTypeIlluminance() As String
            Get
                Return ResourceManager.GetString("SensorTypeIlluminance", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SensorTypeIonChamber() As String
            Get
                Return ResourceManager.GetString("SensorTypeIonChamber", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SensorTypeLuminance() As String
            Get
                Return ResourceManager.GetString("SensorTypeLuminance", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SensorTypemA() As String
            Get
                Return ResourceManager.GetString("SensorTypemA", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SensorTypeMulti() As String
            Get
                Return ResourceManager.GetString("SensorTypeMulti", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SensorTypeNull() As String
            Get
                Return ResourceManager.GetString("SensorTypeNull", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
