Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class DeviceSettingsResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Talbelia.AccuGold.ViewModel.DeviceSettingsResources", GetType(DeviceSettingsResources).Assembly)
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
        
        Friend Shared ReadOnly Property CalibrationSettingTitle() As String
            Get
                Return ResourceManager.GetString("CalibrationSettingTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeviceKlondikeUSBName() As String
            Get
                Return ResourceManager.GetString("DeviceKlondikeUSBName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeviceNuggetName() As String
            Get
                Return ResourceManager.GetString("DeviceNuggetName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property DeviceUSBName() As String
            Get
                Return ResourceManager.GetString("DeviceUSBName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerLevelFreeRunLabel() As String
            Get
                Return ResourceManager.GetString("TriggerLevelFreeRunLabel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerLevelFreeRunTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerLevelFreeRunTooltip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerLevelHighLabel() As String
            Get
                Return ResourceManager.GetString("TriggerLevelHighLabel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerLevelHighTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerLevelHighTooltip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerLevelLowDialogBody() As String
            Get
                Return ResourceManager.GetString("TriggerLevelLowDialogBody", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerLevelLowDialogTitle() As String
            Get
                Return ResourceManager.GetString("TriggerLevelLowDialogTitle", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerLevelLowLabel() As String
            Get
                Return ResourceManager.GetString("TriggerLevelLowLabel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerLevelLowTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerLevelLowTooltip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerLevelStandardLabel() As String
            Get
                Return ResourceManager.GetString("TriggerLevelStandardLabel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerLevelStandardTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerLevelStandardTooltip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerSourceDAPChamberLabel() As String
            Get
                Return ResourceManager.GetString("TriggerSourceDAPChamberLabel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerSourceDAPChamberTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerSourceDAPChamberTooltip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerSourceDAPCheckPlusLabel() As String
            Get
                Return ResourceManager.GetString("TriggerSourceDAPCheckPlusLabel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerSourceDAPCheckPlusTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerSourceDAPCheckPlusTooltip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerSourceDoseDiodeLabel() As String
            Get
                Return ResourceManager.GetString("TriggerSourceDoseDiodeLabel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerSourceDoseDiodeTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerSourceDoseDiodeTooltip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerSourceIonChamberLabel() As String
            Get
                Return ResourceManager.GetString("TriggerSourceIonChamberLabel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerSourceIonChamberTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerSourceIonChamberTooltip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerSourceMultiSensorLabel() As String
            Get
                Return ResourceManager.GetString("TriggerSourceMultiSensorLabel", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TriggerSourceMultiSensorTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerSourceMultiSensorTooltip", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
