Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Labels

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Talbelia.Devices.AccuGold.Definitions.Labels", GetType(Labels).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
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

        Friend Shared ReadOnly Property ItemTypeCalibrationTitleRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeCalibrationTitleRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCalibrationTitleRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeCalibrationTitleRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCalibrationTitleRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeCalibrationTitleRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCanSetEndOfExposureDelay() As String
            Get
                Return ResourceManager.GetString("ItemTypeCanSetEndOfExposureDelay", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeConnectionType() As String
            Get
                Return ResourceManager.GetString("ItemTypeConnectionType", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeCurrentPerPulse() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentPerPulse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCurrentPerPulseRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentPerPulseRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCurrentPerPulseRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentPerPulseRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCurrentPerPulseRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentPerPulseRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeCurrentRatePerPulse() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentRatePerPulse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCurrentRateRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentRateRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCurrentRateRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentRateRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCurrentRateRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentRateRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCurrentRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCurrentRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCurrentRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeCurrentRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeDoseAreaProduct() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProduct", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPermAs() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPermAs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPermAsRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPermAsRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPermAsRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPermAsRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPermAsRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPermAsRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPerPulse() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPerPulse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPerPulseRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPerPulseRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPerPulseRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPerPulseRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPerPulseRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPerPulseRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRate() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRateEnd() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRateEnd", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRateHold() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRateHold", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRateRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRateRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRateRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRateRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRateRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRateRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRateWave() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRateWave", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRatioDapChamberByDapCheck() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRatioDapChamberByDapCheck", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRatioDapCheckByDapChamber() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRatioDapCheckByDapChamber", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProduct() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProduct", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPermAs() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPermAs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPermAsRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPermAsRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPermAsRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPermAsRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPermAsRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPermAsRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPerPulse() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPerPulse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPerPulseRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPerPulseRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPerPulseRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPerPulseRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPerPulseRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPerPulseRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRate() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRateRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRateRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRateRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRateRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRateRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRateRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRateWave() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRateWave", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDosePermAs() As String
            Get
                Return ResourceManager.GetString("ItemTypeDosePermAs", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDosePermAsRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDosePermAsRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDosePermAsRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDosePermAsRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDosePermAsRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDosePermAsRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDosePerPulse() As String
            Get
                Return ResourceManager.GetString("ItemTypeDosePerPulse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDosePerPulseRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDosePerPulseRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDosePerPulseRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDosePerPulseRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDosePerPulseRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDosePerPulseRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeDoseRateEnd() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRateEnd", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRateHold() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRateHold", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeDoseRateRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRateRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRateRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRateRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRateRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRateRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByAgmsRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByAgmsRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByAgmsRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByAgmsRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByAgmsRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByAgmsRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByIC() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByIC", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByICRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByICRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByICRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByICRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByICRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByICRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeDoseRatioICByAgmsRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioICByAgmsRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioICByAgmsRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioICByAgmsRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRatioICByAgmsRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioICByAgmsRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeDoseRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDoseRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeDurationRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDurationRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDurationRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDurationRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeDurationRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDurationRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeEndTimeRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeEndTimeRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeEndTimeRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeEndTimeRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeEndTimeRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeEndTimeRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeErrorMessageRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeErrorMessageRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeErrorMessageRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeErrorMessageRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeErrorMessageRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeErrorMessageRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeExtraAl() As String
            Get
                Return ResourceManager.GetString("ItemTypeExtraAl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltration() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationEnd() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationEnd", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationHigh() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationHigh", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationHighRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationHighRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationHighRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationHighRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationHighRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationHighRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationHold() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationHold", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationIsOutOfRange() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationIsOutOfRange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationLow() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationLow", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationLowRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationLowRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationLowRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationLowRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationLowRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationLowRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFiltrationRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltrationRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFirmwareVersion() As String
            Get
                Return ResourceManager.GetString("ItemTypeFirmwareVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFullResolutionWaveAutoDownloadEnabled() As String
            Get
                Return ResourceManager.GetString("ItemTypeFullResolutionWaveAutoDownloadEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFullResolutionWaveIsMissing() As String
            Get
                Return ResourceManager.GetString("ItemTypeFullResolutionWaveIsMissing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFullWidthHalfMax() As String
            Get
                Return ResourceManager.GetString("ItemTypeFullWidthHalfMax", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFWHMInterval() As String
            Get
                Return ResourceManager.GetString("ItemTypeFWHMInterval", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeFWHMRate() As String
            Get
                Return ResourceManager.GetString("ItemTypeFWHMRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeHardwareVersion() As String
            Get
                Return ResourceManager.GetString("ItemTypeHardwareVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeHasProfileRoi() As String
            Get
                Return ResourceManager.GetString("ItemTypeHasProfileRoi", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeHVLEnd() As String
            Get
                Return ResourceManager.GetString("ItemTypeHVLEnd", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeHVLHold() As String
            Get
                Return ResourceManager.GetString("ItemTypeHVLHold", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeHVLRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeHVLRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeHVLRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeHVLRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeHVLRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeHVLRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeIlluminanceRateRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeIlluminanceRateRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIlluminanceRateRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeIlluminanceRateRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIlluminanceRateRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeIlluminanceRateRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIlluminanceWave() As String
            Get
                Return ResourceManager.GetString("ItemTypeIlluminanceWave", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeImageVersion() As String
            Get
                Return ResourceManager.GetString("ItemTypeImageVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsComboModeEnabled() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsComboModeEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsDAPModeEnabled() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsDAPModeEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsDDEnabled() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsDDEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsDynamicStopTriggerEnabled() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsDynamicStopTriggerEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsExtendedMeasurementMode() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsExtendedMeasurementMode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsFreeRun() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsFreeRun", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsICEnabled() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsICEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsLongerThanWaveBuffer() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsLongerThanWaveBuffer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsMAEnabled() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsMAEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsPulsed() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsPulsed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsSlowRiseWaveModeEnabled() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsSlowRiseWaveModeEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsWaveModeEnabled() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsWaveModeEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeIsWaveTooNoisyForPulseDetection() As String
            Get
                Return ResourceManager.GetString("ItemTypeIsWaveTooNoisyForPulseDetection", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVAverage() As String
            Get
                Return ResourceManager.GetString("ItemTypekVAverage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKVAverageEnd() As String
            Get
                Return ResourceManager.GetString("ItemTypeKVAverageEnd", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKVAverageHold() As String
            Get
                Return ResourceManager.GetString("ItemTypeKVAverageHold", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVAverageRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypekVAverageRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVAverageRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypekVAverageRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVAverageRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypekVAverageRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypekVFftAveragekVRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftAveragekVRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftAveragekVRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftAveragekVRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftAveragekVRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftAveragekVRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypekVFftkVpRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftkVpRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftkVpRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftkVpRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftkVpRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftkVpRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypekVFftZeroToPeakRippleRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftZeroToPeakRippleRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftZeroToPeakRippleRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftZeroToPeakRippleRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftZeroToPeakRippleRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftZeroToPeakRippleRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvHigh() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvHigh", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvHighRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvHighRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvHighRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvHighRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvHighRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvHighRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVIterationsReachedMaxLimit() As String
            Get
                Return ResourceManager.GetString("ItemTypekVIterationsReachedMaxLimit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvLow() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvLow", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvLowRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvLowRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvLowRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvLowRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvLowRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvLowRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeKvpLow() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvpLow", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvpLowRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvpLowRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvpLowRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvpLowRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvpLowRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvpLowRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvpPpvLow() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvpPpvLow", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvpPpvLowRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvpPpvLowRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvpPpvLowRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvpPpvLowRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeKvpPpvLowRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeKvpPpvLowRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVPPV() As String
            Get
                Return ResourceManager.GetString("ItemTypekVPPV", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVPPVRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypekVPPVRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVPPVRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypekVPPVRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVPPVRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypekVPPVRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVSecond() As String
            Get
                Return ResourceManager.GetString("ItemTypekVSecond", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeLibraryProfileId() As String
            Get
                Return ResourceManager.GetString("ItemTypeLibraryProfileId", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeLibraryProfileLabel() As String
            Get
                Return ResourceManager.GetString("ItemTypeLibraryProfileLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeLibraryProfileLabelLong() As String
            Get
                Return ResourceManager.GetString("ItemTypeLibraryProfileLabelLong", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeLowDoseMode() As String
            Get
                Return ResourceManager.GetString("ItemTypeLowDoseMode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeLowDoseModeRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeLowDoseModeRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeLowDoseModeRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeLowDoseModeRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeLowDoseModeRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeLowDoseModeRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeLuminanceRateRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeLuminanceRateRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeLuminanceRateRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeLuminanceRateRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeLuminanceRateRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeLuminanceRateRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeMainSignalInterval() As String
            Get
                Return ResourceManager.GetString("ItemTypeMainSignalInterval", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeManualProfileFileName() As String
            Get
                Return ResourceManager.GetString("ItemTypeManualProfileFileName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeMaximum() As String
            Get
                Return ResourceManager.GetString("ItemTypeMaximum", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeMeasurementMode() As String
            Get
                Return ResourceManager.GetString("ItemTypeMeasurementMode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeMeasurementProfileFilePath() As String
            Get
                Return ResourceManager.GetString("ItemTypeMeasurementProfileFilePath", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeMeasurementProfileName() As String
            Get
                Return ResourceManager.GetString("ItemTypeMeasurementProfileName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeMeasurementStack() As String
            Get
                Return ResourceManager.GetString("ItemTypeMeasurementStack", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeNoiseVoltage() As String
            Get
                Return ResourceManager.GetString("ItemTypeNoiseVoltage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeNoiseVoltageRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeNoiseVoltageRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeNoiseVoltageRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeNoiseVoltageRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeNoiseVoltageRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeNoiseVoltageRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeNoPaddle() As String
            Get
                Return ResourceManager.GetString("ItemTypeNoPaddle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeNuggetControllerVersion() As String
            Get
                Return ResourceManager.GetString("ItemTypeNuggetControllerVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeNuggetName() As String
            Get
                Return ResourceManager.GetString("ItemTypeNuggetName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeNuggetRawId() As String
            Get
                Return ResourceManager.GetString("ItemTypeNuggetRawId", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeNuggetVersion() As String
            Get
                Return ResourceManager.GetString("ItemTypeNuggetVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeNuggetWifiMac() As String
            Get
                Return ResourceManager.GetString("ItemTypeNuggetWifiMac", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeNuggetWifiVersion() As String
            Get
                Return ResourceManager.GetString("ItemTypeNuggetWifiVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeOutOfRange() As String
            Get
                Return ResourceManager.GetString("ItemTypeOutOfRange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeOverallCurrentRate() As String
            Get
                Return ResourceManager.GetString("ItemTypeOverallCurrentRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeOverallDoseAreaProductRate() As String
            Get
                Return ResourceManager.GetString("ItemTypeOverallDoseAreaProductRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeOverallDoseLengthProductRate() As String
            Get
                Return ResourceManager.GetString("ItemTypeOverallDoseLengthProductRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeOverallDoseRate() As String
            Get
                Return ResourceManager.GetString("ItemTypeOverallDoseRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePartialMeasurement() As String
            Get
                Return ResourceManager.GetString("ItemTypePartialMeasurement", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePeakAverage() As String
            Get
                Return ResourceManager.GetString("ItemTypePeakAverage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePeakAverageRate() As String
            Get
                Return ResourceManager.GetString("ItemTypePeakAverageRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePeakAverageRateRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypePeakAverageRateRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePeakAverageRateRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypePeakAverageRateRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePeakAverageRateRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypePeakAverageRateRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypePrePulseDetectedRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypePrePulseDetectedRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePrePulseDetectedRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypePrePulseDetectedRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePrePulseDetectedRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypePrePulseDetectedRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypePrePulseDurationRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypePrePulseDurationRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePrePulseDurationRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypePrePulseDurationRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePrePulseDurationRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypePrePulseDurationRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePrePulseTimeInterval() As String
            Get
                Return ResourceManager.GetString("ItemTypePrePulseTimeInterval", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeProfileLibraryVersion() As String
            Get
                Return ResourceManager.GetString("ItemTypeProfileLibraryVersion", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypePulseAverageDurationRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseAverageDurationRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseAverageDurationRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseAverageDurationRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseAverageDurationRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseAverageDurationRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypePulsePeakFrequency() As String
            Get
                Return ResourceManager.GetString("ItemTypePulsePeakFrequency", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulsePeakFrequencyRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypePulsePeakFrequencyRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulsePeakFrequencyRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypePulsePeakFrequencyRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulsePeakFrequencyRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypePulsePeakFrequencyRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseRate() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseRateRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseRateRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseRateRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseRateRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseRateRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseRateRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypePulseRepetitionPeriod() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseRepetitionPeriod", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeRawDataFile() As String
            Get
                Return ResourceManager.GetString("ItemTypeRawDataFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeRawReanalyzeIsEnabled() As String
            Get
                Return ResourceManager.GetString("ItemTypeRawReanalyzeIsEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeRawReplayFile() As String
            Get
                Return ResourceManager.GetString("ItemTypeRawReplayFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeRawReplayIsEnabled() As String
            Get
                Return ResourceManager.GetString("ItemTypeRawReplayIsEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeResultSelectionLabelCalibration() As String
            Get
                Return ResourceManager.GetString("ItemTypeResultSelectionLabelCalibration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeResultSelectionLabelkV() As String
            Get
                Return ResourceManager.GetString("ItemTypeResultSelectionLabelkV", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeRoiTooNarrow() As String
            Get
                Return ResourceManager.GetString("ItemTypeRoiTooNarrow", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeRoiTooNarrowRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeRoiTooNarrowRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeRoiTooNarrowRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeRoiTooNarrowRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeRoiTooNarrowRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeRoiTooNarrowRoi3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeSensorID() As String
            Get
                Return ResourceManager.GetString("ItemTypeSensorID", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeSensorIsPresent() As String
            Get
                Return ResourceManager.GetString("ItemTypeSensorIsPresent", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeStartTimeRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeStartTimeRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeStartTimeRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeStartTimeRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeStartTimeRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeStartTimeRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeTotalPulseCountRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeTotalPulseCountRoi1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTotalPulseCountRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeTotalPulseCountRoi2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTotalPulseCountRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeTotalPulseCountRoi3", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeUseDapAsIcForQuickStart() As String
            Get
                Return ResourceManager.GetString("ItemTypeUseDapAsIcForQuickStart", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeUseDlpAsIcForQuickStart() As String
            Get
                Return ResourceManager.GetString("ItemTypeUseDlpAsIcForQuickStart", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeWasLowDoseModeUsed() As String
            Get
                Return ResourceManager.GetString("ItemTypeWasLowDoseModeUsed", resourceCulture)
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

        Friend Shared ReadOnly Property SensorTypeDAPChamber() As String
            Get
                Return ResourceManager.GetString("SensorTypeDAPChamber", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SensorTypeDAPCheckPlus() As String
            Get
                Return ResourceManager.GetString("SensorTypeDAPCheckPlus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SensorTypeDigitizer() As String
            Get
                Return ResourceManager.GetString("SensorTypeDigitizer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SensorTypeDLPChamber() As String
            Get
                Return ResourceManager.GetString("SensorTypeDLPChamber", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SensorTypeDoseDiode() As String
            Get
                Return ResourceManager.GetString("SensorTypeDoseDiode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SensorTypeDynalyzer() As String
            Get
                Return ResourceManager.GetString("SensorTypeDynalyzer", resourceCulture)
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

        Friend Shared ReadOnly Property SensorTypeSystem() As String
            Get
                Return ResourceManager.GetString("SensorTypeSystem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UseDlpAsIcForQuickStart() As String
            Get
                Return ResourceManager.GetString("UseDlpAsIcForQuickStart", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
