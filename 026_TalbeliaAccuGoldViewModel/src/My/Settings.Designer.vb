Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.13.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Public NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(sender As Global.System.Object, e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property IsMatrixWindowStayOnTopEnabled() As Boolean
            Get
                Return CType(Me("IsMatrixWindowStayOnTopEnabled"),Boolean)
            End Get
            Set
                Me("IsMatrixWindowStayOnTopEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property UpgradeRequired() As Boolean
            Get
                Return CType(Me("UpgradeRequired"),Boolean)
            End Get
            Set
                Me("UpgradeRequired") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property LastDeviceSerial() As String
            Get
                Return CType(Me("LastDeviceSerial"),String)
            End Get
            Set
                Me("LastDeviceSerial") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gray")>  _
        Public Property SelectedDoseUnit() As Global.Talbelia.AccuGold.ViewModel.DoseUnit
            Get
                Return CType(Me("SelectedDoseUnit"),Global.Talbelia.AccuGold.ViewModel.DoseUnit)
            End Get
            Set
                Me("SelectedDoseUnit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Seconds")>  _
        Public Property SelectedTimeBase() As Global.Talbelia.AccuGold.ViewModel.TimeBase
            Get
                Return CType(Me("SelectedTimeBase"),Global.Talbelia.AccuGold.ViewModel.TimeBase)
            End Get
            Set
                Me("SelectedTimeBase") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Milli")>  _
        Public Property SelectedScaling() As Global.Talbelia.AccuGold.ViewModel.Scaling
            Get
                Return CType(Me("SelectedScaling"),Global.Talbelia.AccuGold.ViewModel.Scaling)
            End Get
            Set
                Me("SelectedScaling") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("AtValue")>  _
        Public Property SelectedUnitPosition() As Global.Talbelia.AccuGold.ViewModel.UnitPosition
            Get
                Return CType(Me("SelectedUnitPosition"),Global.Talbelia.AccuGold.ViewModel.UnitPosition)
            End Get
            Set
                Me("SelectedUnitPosition") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property IsFirstStartup() As Boolean
            Get
                Return CType(Me("IsFirstStartup"),Boolean)
            End Get
            Set
                Me("IsFirstStartup") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RegisteredDigitizerSerial() As String
            Get
                Return CType(Me("RegisteredDigitizerSerial"),String)
            End Get
            Set
                Me("RegisteredDigitizerSerial") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ConfigHealthy() As Boolean
            Get
                Return CType(Me("ConfigHealthy"),Boolean)
            End Get
            Set
                Me("ConfigHealthy") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property IsInCompanionMode() As Boolean
            Get
                Return CType(Me("IsInCompanionMode"),Boolean)
            End Get
            Set
                Me("IsInCompanionMode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PeakVoltage")>  _
        Public Property PreferredVoltageType() As Global.Talbelia.AccuGold.ViewModel.VoltageType
            Get
                Return CType(Me("PreferredVoltageType"),Global.Talbelia.AccuGold.ViewModel.VoltageType)
            End Get
            Set
                Me("PreferredVoltageType") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property IsInExtendedTrial() As Boolean
            Get
                Return CType(Me("IsInExtendedTrial"),Boolean)
            End Get
            Set
                Me("IsInExtendedTrial") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property IsAutoWaveDownloadEnabled() As Boolean
            Get
                Return CType(Me("IsAutoWaveDownloadEnabled"),Boolean)
            End Get
            Set
                Me("IsAutoWaveDownloadEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("en-US")>  _
        Public Property SelectedLanguageCode() As String
            Get
                Return CType(Me("SelectedLanguageCode"),String)
            End Get
            Set
                Me("SelectedLanguageCode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SquareMeter")>  _
        Public Property SelectedDapAreaUnit() As Global.Talbelia.AccuGold.ViewModel.DapAreaUnit
            Get
                Return CType(Me("SelectedDapAreaUnit"),Global.Talbelia.AccuGold.ViewModel.DapAreaUnit)
            End Get
            Set
                Me("SelectedDapAreaUnit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Centimeter")>  _
        Public Property SelectedDlpLengthUnit() As Global.Talbelia.AccuGold.ViewModel.DlpLengthUnit
            Get
                Return CType(Me("SelectedDlpLengthUnit"),Global.Talbelia.AccuGold.ViewModel.DlpLengthUnit)
            End Get
            Set
                Me("SelectedDlpLengthUnit") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property TrialCookieUnhealthy() As Boolean
            Get
                Return CType(Me("TrialCookieUnhealthy"),Boolean)
            End Get
            Set
                Me("TrialCookieUnhealthy") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<ArrayOfString xmlns:xsd=""http://www.w"& _ 
            "3.org/2001/XMLSchema"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" />")>  _
        Public Property ProfileFavorites() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("ProfileFavorites"),Global.System.Collections.Specialized.StringCollection)
            End Get
            Set
                Me("ProfileFavorites") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property IsAutoQuickStartEnabled() As Boolean
            Get
                Return CType(Me("IsAutoQuickStartEnabled"),Boolean)
            End Get
            Set
                Me("IsAutoQuickStartEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property RecentlyUsedSessions() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("RecentlyUsedSessions"),Global.System.Collections.Specialized.StringCollection)
            End Get
            Set
                Me("RecentlyUsedSessions") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property RecentlyUsedMeasurementProfiles() As Global.System.Collections.Specialized.StringCollection
            Get
                Return CType(Me("RecentlyUsedMeasurementProfiles"),Global.System.Collections.Specialized.StringCollection)
            End Get
            Set
                Me("RecentlyUsedMeasurementProfiles") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ShortLengthOrLess")>  _
        Public Property AutoWaveDownloadMode() As Global.Talbelia.AccuGold.ViewModel.AutoWaveDownloadMode
            Get
                Return CType(Me("AutoWaveDownloadMode"),Global.Talbelia.AccuGold.ViewModel.AutoWaveDownloadMode)
            End Get
            Set
                Me("AutoWaveDownloadMode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property UseDapAsIcForQuickStart() As Boolean
            Get
                Return CType(Me("UseDapAsIcForQuickStart"),Boolean)
            End Get
            Set
                Me("UseDapAsIcForQuickStart") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property UseDlpAsIcForQuickStart() As Boolean
            Get
                Return CType(Me("UseDlpAsIcForQuickStart"),Boolean)
            End Get
            Set
                Me("UseDlpAsIcForQuickStart") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Profile")>  _
        Public Property ExportSubset() As String
            Get
                Return CType(Me("ExportSubset"),String)
            End Get
            Set
                Me("ExportSubset") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("CurrentSystemSetting")>  _
        Public Property ExportFormatting() As String
            Get
                Return CType(Me("ExportFormatting"),String)
            End Get
            Set
                Me("ExportFormatting") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ExportIncludeHeader() As Boolean
            Get
                Return CType(Me("ExportIncludeHeader"),Boolean)
            End Get
            Set
                Me("ExportIncludeHeader") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property ExportStandardPath() As String
            Get
                Return CType(Me("ExportStandardPath"),String)
            End Get
            Set
                Me("ExportStandardPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property IsSimpleModeEnabled() As Boolean
            Get
                Return CType(Me("IsSimpleModeEnabled"),Boolean)
            End Get
            Set
                Me("IsSimpleModeEnabled") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property IsUnitSelectionSetToGray() As Boolean
            Get
                Return CType(Me("IsUnitSelectionSetToGray"),Boolean)
            End Get
            Set
                Me("IsUnitSelectionSetToGray") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property IsUpdated() As Boolean
            Get
                Return CType(Me("IsUpdated"),Boolean)
            End Get
            Set
                Me("IsUpdated") = value
            End Set
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public ReadOnly Property SentryDsn() As String
            Get
                Return CType(Me("SentryDsn"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")>  _
        Public ReadOnly Property YukonWifiFallbackAddress() As String
            Get
                Return CType(Me("YukonWifiFallbackAddress"),String)
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2000-01-01")>  _
        Public Property LastUpdateCheckDate() As Date
            Get
                Return CType(Me("LastUpdateCheckDate"),Date)
            End Get
            Set
                Me("LastUpdateCheckDate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property DismissedUpdateVersions() As String
            Get
                Return CType(Me("DismissedUpdateVersions"),String)
            End Get
            Set
                Me("DismissedUpdateVersions") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.Talbelia.AccuGold.ViewModel.My.MySettings
            Get
                Return Global.Talbelia.AccuGold.ViewModel.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
