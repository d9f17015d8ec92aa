Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class KlondikeResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Talbelia.AccuGold.ViewModel.KlondikeResources", GetType(KlondikeResources).Assembly)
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
        
        Friend Shared ReadOnly Property KlondikeSettings_OptionDisabled() As String
            Get
                Return ResourceManager.GetString("KlondikeSettings_OptionDisabled", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property KlondikeSettings_OptionEnabled() As String
            Get
                Return ResourceManager.GetString("KlondikeSettings_OptionEnabled", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property KlondikeSettings_TriggerLevel_Free() As String
            Get
                Return ResourceManager.GetString("KlondikeSettings_TriggerLevel_Free", resourceCulture)
            End Get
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
        
        Friend Shared ReadOnly Property NuggetBatteryState_Charging() As String
            Get
                Return ResourceManager.GetString("NuggetBatteryState_Charging", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NuggetBatteryState_Error() As String
            Get
                Return ResourceManager.GetString("NuggetBatteryState_Error", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NuggetBatteryState_High() As String
            Get
                Return ResourceManager.GetString("NuggetBatteryState_High", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NuggetBatteryState_Low() As String
            Get
                Return ResourceManager.GetString("NuggetBatteryState_Low", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NuggetBatteryState_Medium() As String
            Get
                Return ResourceManager.GetString("NuggetBatteryState_Medium", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NuggetBatteryState_Tooltip() As String
            Get
                Return ResourceManager.GetString("NuggetBatteryState_Tooltip", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NuggetBatteryState_Unknown() As String
            Get
                Return ResourceManager.GetString("NuggetBatteryState_Unknown", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property NuggetBatteryState_VeryLow() As String
            Get
                Return ResourceManager.GetString("NuggetBatteryState_VeryLow", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
