Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class DeviceStrings
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Talbelia.Astatine.Yukon.DeviceStrings", GetType(DeviceStrings).Assembly)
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
        
        Friend Shared ReadOnly Property KlondikeSettings_TriggerLevel_High() As String
            Get
                Return ResourceManager.GetString("KlondikeSettings_TriggerLevel_High", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property KlondikeSettings_TriggerLevel_Low() As String
            Get
                Return ResourceManager.GetString("KlondikeSettings_TriggerLevel_Low", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property KlondikeSettings_TriggerLevel_Standard() As String
            Get
                Return ResourceManager.GetString("KlondikeSettings_TriggerLevel_Standard", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorAgmsKvHigh() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorAgmsKvHigh", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorAgmsKvLow() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorAgmsKvLow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorAgmsKvpPpvLow() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorAgmsKvpPpvLow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorAgmsOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorAgmsOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorChamberOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorChamberOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorDoseDiodeOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorDoseDiodeOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorDynalyzerKvpLow() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorDynalyzerKvpLow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorDynalyzerKvpPpvLow() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorDynalyzerKvpPpvLow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorFiltrationHigh() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorFiltrationHigh", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorFiltrationLow() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorFiltrationLow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorLowDoseMode() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorLowDoseMode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorMaOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorMaOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorUnknown() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorUnknown", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorWaveMetaDataMissing() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorWaveMetaDataMissing", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property PreviewWaveDescription() As String
            Get
                Return ResourceManager.GetString("PreviewWaveDescription", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ProfileMetaDataAnode() As String
            Get
                Return ResourceManager.GetString("ProfileMetaDataAnode", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ProfileMetaDataConditions() As String
            Get
                Return ResourceManager.GetString("ProfileMetaDataConditions", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ProfileMetaDataDateLastMod() As String
            Get
                Return ResourceManager.GetString("ProfileMetaDataDateLastMod", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ProfileMetaDataExtractedRegion() As String
            Get
                Return ResourceManager.GetString("ProfileMetaDataExtractedRegion", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ProfileMetaDataFilter() As String
            Get
                Return ResourceManager.GetString("ProfileMetaDataFilter", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ProfileMetaDataManufacturer() As String
            Get
                Return ResourceManager.GetString("ProfileMetaDataManufacturer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ProfileMetaDataModel() As String
            Get
                Return ResourceManager.GetString("ProfileMetaDataModel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ProfileMetaDataProfile() As String
            Get
                Return ResourceManager.GetString("ProfileMetaDataProfile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ProfileMetaDataSensor() As String
            Get
                Return ResourceManager.GetString("ProfileMetaDataSensor", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ProfileMetaDataThreshold() As String
            Get
                Return ResourceManager.GetString("ProfileMetaDataThreshold", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property StandardMeasurementProfileFilePathDefaultValue() As String
            Get
                Return ResourceManager.GetString("StandardMeasurementProfileFilePathDefaultValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property T3BatteryState_Charging() As String
            Get
                Return ResourceManager.GetString("T3BatteryState_Charging", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property T3BatteryState_Error() As String
            Get
                Return ResourceManager.GetString("T3BatteryState_Error", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property T3BatteryState_High() As String
            Get
                Return ResourceManager.GetString("T3BatteryState_High", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property T3BatteryState_Low() As String
            Get
                Return ResourceManager.GetString("T3BatteryState_Low", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property T3BatteryState_Medium() As String
            Get
                Return ResourceManager.GetString("T3BatteryState_Medium", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property T3BatteryState_Tooltip() As String
            Get
                Return ResourceManager.GetString("T3BatteryState_Tooltip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property T3BatteryState_Unknown() As String
            Get
                Return ResourceManager.GetString("T3BatteryState_Unknown", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property T3BatteryState_VeryLow() As String
            Get
                Return ResourceManager.GetString("T3BatteryState_VeryLow", resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property MeasurementErrorAveragekVIsOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorAveragekVIsOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorFiltrationIsOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorFiltrationIsOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorPartialMeasurement() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorPartialMeasurement", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorRoiTooNarrow() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorRoiTooNarrow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorSignalIsTooLow() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorSignalIsTooLow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorTooNoisyForPulseDetection() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorTooNoisyForPulseDetection", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorTooShort() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorTooShort", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorWasLowDoseModeUsed() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorWasLowDoseModeUsed", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementWaveErrorIsLongerThanWaveBuffer() As String
            Get
                Return ResourceManager.GetString("MeasurementWaveErrorIsLongerThanWaveBuffer", resourceCulture)
            End Get
        End Property
        
    End Class
End Namespace
