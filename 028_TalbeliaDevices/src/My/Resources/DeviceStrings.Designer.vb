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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Talbelia.Devices.DeviceStrings", GetType(DeviceStrings).Assembly)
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
        
        Friend Shared ReadOnly Property ErrorNoSensorAttached() As String
            Get
                Return ResourceManager.GetString("ErrorNoSensorAttached", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorSensorNotAllowedForThisDigitizer() As String
            Get
                Return ResourceManager.GetString("ErrorSensorNotAllowedForThisDigitizer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextAuxMayOnlyBeUsedAlone() As String
            Get
                Return ResourceManager.GetString("ErrorTextAuxMayOnlyBeUsedAlone", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextChamberAdapterVacantException() As String
            Get
                Return ResourceManager.GetString("ErrorTextChamberAdapterVacantException", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextClampMissing() As String
            Get
                Return ResourceManager.GetString("ErrorTextClampMissing", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextConnectionFail() As String
            Get
                Return ResourceManager.GetString("ErrorTextConnectionFail", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextConnectionLost() As String
            Get
                Return ResourceManager.GetString("ErrorTextConnectionLost", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextDeviceNotFound() As String
            Get
                Return ResourceManager.GetString("ErrorTextDeviceNotFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextDriverError() As String
            Get
                Return ResourceManager.GetString("ErrorTextDriverError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextExceedingRefineBlocks() As String
            Get
                Return ResourceManager.GetString("ErrorTextExceedingRefineBlocks", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextIchBias() As String
            Get
                Return ResourceManager.GetString("ErrorTextIchBias", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextLightSensorMayOnlyBeUsedAlone() As String
            Get
                Return ResourceManager.GetString("ErrorTextLightSensorMayOnlyBeUsedAlone", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextLoopCanNotStart() As String
            Get
                Return ResourceManager.GetString("ErrorTextLoopCanNotStart", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextLoopError() As String
            Get
                Return ResourceManager.GetString("ErrorTextLoopError", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextLowVoltage() As String
            Get
                Return ResourceManager.GetString("ErrorTextLowVoltage", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextNegativeDose() As String
            Get
                Return ResourceManager.GetString("ErrorTextNegativeDose", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextNoMSCalibration() As String
            Get
                Return ResourceManager.GetString("ErrorTextNoMSCalibration", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextNoMemory() As String
            Get
                Return ResourceManager.GetString("ErrorTextNoMemory", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextNoTriggerSensorAttached() As String
            Get
                Return ResourceManager.GetString("ErrorTextNoTriggerSensorAttached", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextProbeBattery() As String
            Get
                Return ResourceManager.GetString("ErrorTextProbeBattery", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextTransmissionGaps() As String
            Get
                Return ResourceManager.GetString("ErrorTextTransmissionGaps", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrorTextZeroOutOfRange() As String
            Get
                Return ResourceManager.GetString("ErrorTextZeroOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorAgmsOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorAgmsOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorAuxOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorAuxOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorAveragekVIsOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorAveragekVIsOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorClampOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorClampOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorDAPChamberOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorDAPChamberOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorDAPCheckPlusOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorDAPCheckPlusOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorDoseDiodeOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorDoseDiodeOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorFiltrationIsOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorFiltrationIsOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorIonChamberOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorIonChamberOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorLightOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorLightOutOfRange", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorSignalIsTooLow() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorSignalIsTooLow", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MeasurementErrorWasLowDoseModeUsed() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorWasLowDoseModeUsed", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
