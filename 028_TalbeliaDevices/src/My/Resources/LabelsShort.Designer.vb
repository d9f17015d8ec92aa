Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class LabelsShort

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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Talbelia.Devices.LabelsShort", GetType(LabelsShort).Assembly)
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

        Friend Shared ReadOnly Property ItemTypeAirPressure() As String
            Get
                Return ResourceManager.GetString("ItemTypeAirPressure", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeCalibrationTitle() As String
            Get
                Return ResourceManager.GetString("ItemTypeCalibrationTitle", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeDoseRate() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRate", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypeFiltration() As String
            Get
                Return ResourceManager.GetString("ItemTypeFiltration", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypekVAverage() As String
            Get
                Return ResourceManager.GetString("ItemTypekVAverage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypekVFftAveragekV() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftAveragekV", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypekVFftZeroToPeakRipple() As String
            Get
                Return ResourceManager.GetString("ItemTypekVFftZeroToPeakRipple", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypePrePulseTimeInterval() As String
            Get
                Return ResourceManager.GetString("ItemTypePrePulseTimeInterval", resourceCulture)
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

        Friend Shared ReadOnly Property ItemTypePulseRate() As String
            Get
                Return ResourceManager.GetString("ItemTypePulseRate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ItemTypeTemperature() As String
            Get
                Return ResourceManager.GetString("ItemTypeTemperature", resourceCulture)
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
    End Class
End Namespace
