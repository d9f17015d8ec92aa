Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class ViewModelResources
        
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
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Talbelia.AccuGold.ViewModel.ViewModelResources", GetType(ViewModelResources).Assembly)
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
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Public Shared ReadOnly Property AboutWindow_UpdateCheck_State_Checking() As String
            Get
                Return ResourceManager.GetString("AboutWindow_UpdateCheck_State_Checking", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AboutWindow_UpdateCheck_State_Checking_Tooltip() As String
            Get
                Return ResourceManager.GetString("AboutWindow_UpdateCheck_State_Checking_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AboutWindow_UpdateCheck_State_ErrorOffline() As String
            Get
                Return ResourceManager.GetString("AboutWindow_UpdateCheck_State_ErrorOffline", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AboutWindow_UpdateCheck_State_ErrorServer() As String
            Get
                Return ResourceManager.GetString("AboutWindow_UpdateCheck_State_ErrorServer", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AboutWindow_UpdateCheck_State_ErrorUnknown() As String
            Get
                Return ResourceManager.GetString("AboutWindow_UpdateCheck_State_ErrorUnknown", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AboutWindow_UpdateCheck_State_ErrorUnknown_Tooltip() As String
            Get
                Return ResourceManager.GetString("AboutWindow_UpdateCheck_State_ErrorUnknown_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AboutWindow_UpdateCheck_State_NewVersionAvailable() As String
            Get
                Return ResourceManager.GetString("AboutWindow_UpdateCheck_State_NewVersionAvailable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AboutWindow_UpdateCheck_State_UpToDate() As String
            Get
                Return ResourceManager.GetString("AboutWindow_UpdateCheck_State_UpToDate", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AccuGoldSupportWebsiteUrl() As String
            Get
                Return ResourceManager.GetString("AccuGoldSupportWebsiteUrl", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Activation_MeasurementsLeft_DueLater() As String
            Get
                Return ResourceManager.GetString("Activation_MeasurementsLeft_DueLater", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Activation_MeasurementsLeft_DueNow() As String
            Get
                Return ResourceManager.GetString("Activation_MeasurementsLeft_DueNow", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Activation_MeasurementsLeft_DueSoon() As String
            Get
                Return ResourceManager.GetString("Activation_MeasurementsLeft_DueSoon", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Activation_MeasurementsLeft_OneLeft() As String
            Get
                Return ResourceManager.GetString("Activation_MeasurementsLeft_OneLeft", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Activation_TrialMode_TemporaryActivation() As String
            Get
                Return ResourceManager.GetString("Activation_TrialMode_TemporaryActivation", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Activation_TrialModeCookieUnhealthyWarning() As String
            Get
                Return ResourceManager.GetString("Activation_TrialModeCookieUnhealthyWarning", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActivationWizardDialog_ConnectionStep_ConnectButton_Content() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialog_ConnectionStep_ConnectButton_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActivationWizardDialog_ConnectionStep_ErrorState() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialog_ConnectionStep_ErrorState", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActivationWizardDialog_ConnectionStep_ErrorState_ProceedButton_Content() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialog_ConnectionStep_ErrorState_ProceedButton_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActivationWizardDialog_ConnectionStep_FinishedState() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialog_ConnectionStep_FinishedState", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActivationWizardDialog_ConnectionStep_FinishedState_ProceedButton_Content() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialog_ConnectionStep_FinishedState_ProceedButton_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActivationWizardDialog_ConnectionStep_InitialState() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialog_ConnectionStep_InitialState", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActivationWizardDialog_ConnectionStep_ProceedButton_Content() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialog_ConnectionStep_ProceedButton_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActivationWizardDialog_ConnectionStep_ReadingState() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialog_ConnectionStep_ReadingState", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActivationWizardDialog_ConnectionStep_ReadingState_ProceedButton_Content() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialog_ConnectionStep_ReadingState_ProceedButton_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActivationWizardDialog_ConnectionStep_RetryButton_Content() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialog_ConnectionStep_RetryButton_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActivationWizardDialog_TabTitleActivationStep() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialog_TabTitleActivationStep", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActivationWizardDialog_TabTitleConnectStep() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialog_TabTitleConnectStep", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ActivationWizardDialog_TabTitleRegisterStep() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialog_TabTitleRegisterStep", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdditionalInfosToClipboardDialog_Body() As String
            Get
                Return ResourceManager.GetString("AdditionalInfosToClipboardDialog_Body", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdditionalInfosToClipboardDialog_Title() As String
            Get
                Return ResourceManager.GetString("AdditionalInfosToClipboardDialog_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Copy_Body() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Copy_Body", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Copy_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Copy_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Journal_SessionMetaData_MeasurementsLabel_Text() As String
            Get
                Return ResourceManager.GetString("AppMenu_Journal_SessionMetaData_MeasurementsLabel_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Journal_SessionMetaData_NewTitle() As String
            Get
                Return ResourceManager.GetString("AppMenu_Journal_SessionMetaData_NewTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_ProfileFavoritesContextMenu_Remove_Header() As String
            Get
                Return ResourceManager.GetString("AppMenu_ProfileFavoritesContextMenu_Remove_Header", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_ProfileFavoritesContextMenu_View_Header() As String
            Get
                Return ResourceManager.GetString("AppMenu_ProfileFavoritesContextMenu_View_Header", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Settings_ImportProfileLibrary_Dialog_Body() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_ImportProfileLibrary_Dialog_Body", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Settings_ImportProfileLibrary_Dialog_CancelButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_ImportProfileLibrary_Dialog_CancelButton_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Settings_ImportProfileLibrary_Dialog_PrimaryButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_ImportProfileLibrary_Dialog_PrimaryButton_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Settings_ImportProfileLibrary_Dialog_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_ImportProfileLibrary_Dialog_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Settings_ImportProfileLibraryFailed_Dialog_Body() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_ImportProfileLibraryFailed_Dialog_Body", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Settings_ImportProfileLibraryFailed_Dialog_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_ImportProfileLibraryFailed_Dialog_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Settings_ImportProfileLibrarySuccess_Dialog_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_ImportProfileLibrarySuccess_Dialog_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Settings_ImportProfileLibrarySuccess_Dialog_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_ImportProfileLibrarySuccess_Dialog_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Settings_LanguageSelection_Chinese_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_LanguageSelection_Chinese_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Settings_LanguageSelection_English_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_LanguageSelection_English_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Settings_LanguageSelection_French_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_LanguageSelection_French_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Settings_LanguageSelection_German_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_LanguageSelection_German_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Settings_LanguageSelection_Lithuanian_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_LanguageSelection_Lithuanian_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AppMenu_Settings_LanguageSelection_Spanish_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_LanguageSelection_Spanish_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoExportedMeasurementsFileName() As String
            Get
                Return ResourceManager.GetString("AutoExportedMeasurementsFileName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoExportedMeasurementsFolderName() As String
            Get
                Return ResourceManager.GetString("AutoExportedMeasurementsFolderName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoExportedMeasurementsUnitWarning() As String
            Get
                Return ResourceManager.GetString("AutoExportedMeasurementsUnitWarning", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BackupSaver_WarningDialog_Body() As String
            Get
                Return ResourceManager.GetString("BackupSaver_WarningDialog_Body", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BackupSaver_WarningDialog_CancelButton_Title() As String
            Get
                Return ResourceManager.GetString("BackupSaver_WarningDialog_CancelButton_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BackupSaver_WarningDialog_PrimaryButton_Title() As String
            Get
                Return ResourceManager.GetString("BackupSaver_WarningDialog_PrimaryButton_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BackupSaver_WarningDialog_SecondaryButton_Title() As String
            Get
                Return ResourceManager.GetString("BackupSaver_WarningDialog_SecondaryButton_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BackupSaver_WarningDialog_Title() As String
            Get
                Return ResourceManager.GetString("BackupSaver_WarningDialog_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BandwidthFilterSettingInPreviewWaveFormat() As String
            Get
                Return ResourceManager.GetString("BandwidthFilterSettingInPreviewWaveFormat", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BandwidthFilterViewModel_OptionOff() As String
            Get
                Return ResourceManager.GetString("BandwidthFilterViewModel_OptionOff", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Command_AdditionalInfo_CopyToClipboard_Label() As String
            Get
                Return ResourceManager.GetString("Command_AdditionalInfo_CopyToClipboard_Label", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Command_AdditionalInfo_CopyToClipboard_Tooltip() As String
            Get
                Return ResourceManager.GetString("Command_AdditionalInfo_CopyToClipboard_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Command_AdditionalInfo_ExportRawData_Label() As String
            Get
                Return ResourceManager.GetString("Command_AdditionalInfo_ExportRawData_Label", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Command_AdditionalInfo_ExportRawData_Tooltip() As String
            Get
                Return ResourceManager.GetString("Command_AdditionalInfo_ExportRawData_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Command_Wave_CopyToClipboard_Label() As String
            Get
                Return ResourceManager.GetString("Command_Wave_CopyToClipboard_Label", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Command_Wave_CopyToClipboard_Tooltip() As String
            Get
                Return ResourceManager.GetString("Command_Wave_CopyToClipboard_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Command_Wave_SetAutoRoi_Label() As String
            Get
                Return ResourceManager.GetString("Command_Wave_SetAutoRoi_Label", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Command_Wave_SetAutoRoi_Tooltip() As String
            Get
                Return ResourceManager.GetString("Command_Wave_SetAutoRoi_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Command_Wave_ZoomIn_Label() As String
            Get
                Return ResourceManager.GetString("Command_Wave_ZoomIn_Label", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Command_Wave_ZoomIn_Tooltip() As String
            Get
                Return ResourceManager.GetString("Command_Wave_ZoomIn_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Command_Wave_ZoomOut_Label() As String
            Get
                Return ResourceManager.GetString("Command_Wave_ZoomOut_Label", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Command_Wave_ZoomOut_Tooltip() As String
            Get
                Return ResourceManager.GetString("Command_Wave_ZoomOut_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Command_Wave_ZoomReset_Label() As String
            Get
                Return ResourceManager.GetString("Command_Wave_ZoomReset_Label", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Command_Wave_ZoomReset_Tooltip() As String
            Get
                Return ResourceManager.GetString("Command_Wave_ZoomReset_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandTooltipProfilesListAdd() As String
            Get
                Return ResourceManager.GetString("CommandTooltipProfilesListAdd", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandTooltipProfilesListDelete() As String
            Get
                Return ResourceManager.GetString("CommandTooltipProfilesListDelete", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandTooltipProfilesListEdit() As String
            Get
                Return ResourceManager.GetString("CommandTooltipProfilesListEdit", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandTooltipProfilesListMoveDown() As String
            Get
                Return ResourceManager.GetString("CommandTooltipProfilesListMoveDown", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandTooltipProfilesListMoveUp() As String
            Get
                Return ResourceManager.GetString("CommandTooltipProfilesListMoveUp", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandTooltipSetViewToRoi() As String
            Get
                Return ResourceManager.GetString("CommandTooltipSetViewToRoi", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_LocalKlondike_Legend() As String
            Get
                Return ResourceManager.GetString("ConnectionType_LocalKlondike_Legend", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_LocalKlondike_Title() As String
            Get
                Return ResourceManager.GetString("ConnectionType_LocalKlondike_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_Usb_Legend() As String
            Get
                Return ResourceManager.GetString("ConnectionType_Usb_Legend", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_Usb_Title() As String
            Get
                Return ResourceManager.GetString("ConnectionType_Usb_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_UsbManual_Legend() As String
            Get
                Return ResourceManager.GetString("ConnectionType_UsbManual_Legend", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_UsbProfile_Legend() As String
            Get
                Return ResourceManager.GetString("ConnectionType_UsbProfile_Legend", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_UsbSerial_Title() As String
            Get
                Return ResourceManager.GetString("ConnectionType_UsbSerial_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_UsbSerialManual_Legend() As String
            Get
                Return ResourceManager.GetString("ConnectionType_UsbSerialManual_Legend", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_UsbSimulatorKlondike_Legend() As String
            Get
                Return ResourceManager.GetString("ConnectionType_UsbSimulatorKlondike_Legend", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_UsbSimulatorKlondike_Title() As String
            Get
                Return ResourceManager.GetString("ConnectionType_UsbSimulatorKlondike_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_UsbSimulatorLegacy_Legend() As String
            Get
                Return ResourceManager.GetString("ConnectionType_UsbSimulatorLegacy_Legend", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_UsbSimulatorLegacy_Title() As String
            Get
                Return ResourceManager.GetString("ConnectionType_UsbSimulatorLegacy_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_Wifi_Title() As String
            Get
                Return ResourceManager.GetString("ConnectionType_Wifi_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_WifiYukonManual_Legend() As String
            Get
                Return ResourceManager.GetString("ConnectionType_WifiYukonManual_Legend", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_WifiYukonProfile_Legend() As String
            Get
                Return ResourceManager.GetString("ConnectionType_WifiYukonProfile_Legend", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DesignTimeSession() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("DesignTimeSession", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        Public Shared ReadOnly Property DeviceMessageTriggerWasResetToAgms() As String
            Get
                Return ResourceManager.GetString("DeviceMessageTriggerWasResetToAgms", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeviceMessageTriggerWasResetToDd() As String
            Get
                Return ResourceManager.GetString("DeviceMessageTriggerWasResetToDd", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeviceMessageWaveModeWasActivated() As String
            Get
                Return ResourceManager.GetString("DeviceMessageWaveModeWasActivated", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeviceState_Connecting() As String
            Get
                Return ResourceManager.GetString("DeviceState_Connecting", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeviceState_Error() As String
            Get
                Return ResourceManager.GetString("DeviceState_Error", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeviceState_Init() As String
            Get
                Return ResourceManager.GetString("DeviceState_Init", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeviceState_Measuring() As String
            Get
                Return ResourceManager.GetString("DeviceState_Measuring", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeviceState_Offline() As String
            Get
                Return ResourceManager.GetString("DeviceState_Offline", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeviceState_Paused() As String
            Get
                Return ResourceManager.GetString("DeviceState_Paused", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeviceState_Undefined() As String
            Get
                Return ResourceManager.GetString("DeviceState_Undefined", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeviceState_ZeroInit() As String
            Get
                Return ResourceManager.GetString("DeviceState_ZeroInit", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeviceState_ZeroRefine() As String
            Get
                Return ResourceManager.GetString("DeviceState_ZeroRefine", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeviceState_ZeroStabilize() As String
            Get
                Return ResourceManager.GetString("DeviceState_ZeroStabilize", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DynamicStopTriggerDisabledLabel() As String
            Get
                Return ResourceManager.GetString("DynamicStopTriggerDisabledLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DynamicStopTriggerEnabledLabel() As String
            Get
                Return ResourceManager.GetString("DynamicStopTriggerEnabledLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EndOfExposureDelayEightLabel() As String
            Get
                Return ResourceManager.GetString("EndOfExposureDelayEightLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EndOfExposureDelayEightTooltip() As String
            Get
                Return ResourceManager.GetString("EndOfExposureDelayEightTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EndOfExposureDelayFiveLabel() As String
            Get
                Return ResourceManager.GetString("EndOfExposureDelayFiveLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EndOfExposureDelayFiveTooltip() As String
            Get
                Return ResourceManager.GetString("EndOfExposureDelayFiveTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EndOfExposureDelayMinimumLabel() As String
            Get
                Return ResourceManager.GetString("EndOfExposureDelayMinimumLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EndOfExposureDelayMinimumTooltip() As String
            Get
                Return ResourceManager.GetString("EndOfExposureDelayMinimumTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EndOfExposureDelayThreeLabel() As String
            Get
                Return ResourceManager.GetString("EndOfExposureDelayThreeLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EndOfExposureDelayThreeTooltip() As String
            Get
                Return ResourceManager.GetString("EndOfExposureDelayThreeTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrorMessageFileLoadFailed() As String
            Get
                Return ResourceManager.GetString("ErrorMessageFileLoadFailed", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrorMessageFileSaveFailed() As String
            Get
                Return ResourceManager.GetString("ErrorMessageFileSaveFailed", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrorMessageFileSaveFailedDialogBody() As String
            Get
                Return ResourceManager.GetString("ErrorMessageFileSaveFailedDialogBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrorMessageFileSaveFailedMemory() As String
            Get
                Return ResourceManager.GetString("ErrorMessageFileSaveFailedMemory", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrorMessageFileSaveFailedNoRawData() As String
            Get
                Return ResourceManager.GetString("ErrorMessageFileSaveFailedNoRawData", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ErrorMessageTitle() As String
            Get
                Return ResourceManager.GetString("ErrorMessageTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExcelExportDialogAppendFile() As String
            Get
                Return ResourceManager.GetString("ExcelExportDialogAppendFile", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExcelExportDialogCreateNewFile() As String
            Get
                Return ResourceManager.GetString("ExcelExportDialogCreateNewFile", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExcelExportDialogListValues() As String
            Get
                Return ResourceManager.GetString("ExcelExportDialogListValues", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExcelExportDialogMatrixValues() As String
            Get
                Return ResourceManager.GetString("ExcelExportDialogMatrixValues", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExcelExportTemplateFolder() As String
            Get
                Return ResourceManager.GetString("ExcelExportTemplateFolder", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExcelExportWorksheetNotAvailableMessageBody() As String
            Get
                Return ResourceManager.GetString("ExcelExportWorksheetNotAvailableMessageBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExcelExportWorksheetProtectedMessageBody() As String
            Get
                Return ResourceManager.GetString("ExcelExportWorksheetProtectedMessageBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExcelLinkCloseExcelDialogsMessage() As String
            Get
                Return ResourceManager.GetString("ExcelLinkCloseExcelDialogsMessage", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExcelLinkCommunicationWithExcelFailedMessage() As String
            Get
                Return ResourceManager.GetString("ExcelLinkCommunicationWithExcelFailedMessage", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExcelLinkErrorMesssageBody() As String
            Get
                Return ResourceManager.GetString("ExcelLinkErrorMesssageBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExcelLinkRescanErrorMessageBody() As String
            Get
                Return ResourceManager.GetString("ExcelLinkRescanErrorMessageBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExportRawDataDialogFilter() As String
            Get
                Return ResourceManager.GetString("ExportRawDataDialogFilter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExportRawDataDialogTitle() As String
            Get
                Return ResourceManager.GetString("ExportRawDataDialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExportRawDataFailedBody() As String
            Get
                Return ResourceManager.GetString("ExportRawDataFailedBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExportRawDataFailedTitle() As String
            Get
                Return ResourceManager.GetString("ExportRawDataFailedTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExportRawDataSuccessBody() As String
            Get
                Return ResourceManager.GetString("ExportRawDataSuccessBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ExportRawDataSuccessTitle() As String
            Get
                Return ResourceManager.GetString("ExportRawDataSuccessTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileDialogFilterAG3Session() As String
            Get
                Return ResourceManager.GetString("FileDialogFilterAG3Session", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileDialogFilterRawAG3Session() As String
            Get
                Return ResourceManager.GetString("FileDialogFilterRawAG3Session", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileDialogImportJournalSessionTitle() As String
            Get
                Return ResourceManager.GetString("FileDialogImportJournalSessionTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileTransferState_Aborted() As String
            Get
                Return ResourceManager.GetString("FileTransferState_Aborted", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileTransferState_Done() As String
            Get
                Return ResourceManager.GetString("FileTransferState_Done", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileTransferState_Finalizing() As String
            Get
                Return ResourceManager.GetString("FileTransferState_Finalizing", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileTransferState_Initializing() As String
            Get
                Return ResourceManager.GetString("FileTransferState_Initializing", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FileTransferState_Transferring() As String
            Get
                Return ResourceManager.GetString("FileTransferState_Transferring", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IchWaveMessageDefault() As String
            Get
                Return ResourceManager.GetString("IchWaveMessageDefault", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IchWaveMessageIsTooShort() As String
            Get
                Return ResourceManager.GetString("IchWaveMessageIsTooShort", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IchWaveMessageLegacyChamber() As String
            Get
                Return ResourceManager.GetString("IchWaveMessageLegacyChamber", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property IchWaveMessageWaveModeOff() As String
            Get
                Return ResourceManager.GetString("IchWaveMessageWaveModeOff", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportSessionDialogTitle() As String
            Get
                Return ResourceManager.GetString("ImportSessionDialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InfosToClipboardDialogBody() As String
            Get
                Return ResourceManager.GetString("InfosToClipboardDialogBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InfosToClipboardDialogTitle() As String
            Get
                Return ResourceManager.GetString("InfosToClipboardDialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LabelApplicationVersion() As String
            Get
                Return ResourceManager.GetString("LabelApplicationVersion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LabelFtdiDriverVersion() As String
            Get
                Return ResourceManager.GetString("LabelFtdiDriverVersion", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LabelFtdiUnkown() As String
            Get
                Return ResourceManager.GetString("LabelFtdiUnkown", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ObdedexWebsiteUrl() As String
            Get
                Return ResourceManager.GetString("ObdedexWebsiteUrl", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainMenu_Manual_FileName() As String
            Get
                Return ResourceManager.GetString("MainMenu_Manual_FileName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_WindowCommands_SwitchLanguageButton_OptionFrench() As String
            Get
                Return ResourceManager.GetString("MainWindow_WindowCommands_SwitchLanguageButton_OptionFrench", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MainWindow_WindowCommands_SwitchLanguageButton_OptionSpanish() As String
            Get
                Return ResourceManager.GetString("MainWindow_WindowCommands_SwitchLanguageButton_OptionSpanish", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ManualSettingsLinkCopiedSuccessDialog_Body() As String
            Get
                Return ResourceManager.GetString("ManualSettingsLinkCopiedSuccessDialog_Body", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ManualSettingsLinkCopiedSuccessDialog_Title() As String
            Get
                Return ResourceManager.GetString("ManualSettingsLinkCopiedSuccessDialog_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementHeader_Title() As String
            Get
                Return ResourceManager.GetString("MeasurementHeader_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementView_CustomizeMatrixLayoutButton_Label() As String
            Get
                Return ResourceManager.GetString("MeasurementView_CustomizeMatrixLayoutButton_Label", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementView_CustomizeMatrixLayoutButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementView_CustomizeMatrixLayoutButton_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementView_EditProfileButton_Label() As String
            Get
                Return ResourceManager.GetString("MeasurementView_EditProfileButton_Label", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementView_EditProfileButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementView_EditProfileButton_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementView_ExportWaveToExcelButton_Label() As String
            Get
                Return ResourceManager.GetString("MeasurementView_ExportWaveToExcelButton_Label", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementView_ExportWaveToExcelButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementView_ExportWaveToExcelButton_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementView_OpenUnitsMenuButton_Label() As String
            Get
                Return ResourceManager.GetString("MeasurementView_OpenUnitsMenuButton_Label", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementView_OpenUnitsMenuButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementView_OpenUnitsMenuButton_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementView_ReAnalyzeButton_Label() As String
            Get
                Return ResourceManager.GetString("MeasurementView_ReAnalyzeButton_Label", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementView_ReAnalyzeButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementView_ReAnalyzeButton_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementView_StartNewJournalSessionButton_Label() As String
            Get
                Return ResourceManager.GetString("MeasurementView_StartNewJournalSessionButton_Label", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementView_StartNewJournalSessionButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementView_StartNewJournalSessionButton_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MenuItemLabelCopyWave() As String
            Get
                Return ResourceManager.GetString("MenuItemLabelCopyWave", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MenuItemLabelExportWave() As String
            Get
                Return ResourceManager.GetString("MenuItemLabelExportWave", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MenuItemLabelExportWaveNewInstance() As String
            Get
                Return ResourceManager.GetString("MenuItemLabelExportWaveNewInstance", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MessageExcelExportFinished() As String
            Get
                Return ResourceManager.GetString("MessageExcelExportFinished", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MessageExcelIsNotInstalled() As String
            Get
                Return ResourceManager.GetString("MessageExcelIsNotInstalled", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MessageExportToClipboardSuccess() As String
            Get
                Return ResourceManager.GetString("MessageExportToClipboardSuccess", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MessageExportToCSVSuccess() As String
            Get
                Return ResourceManager.GetString("MessageExportToCSVSuccess", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MessageSaveInProgress() As String
            Get
                Return ResourceManager.GetString("MessageSaveInProgress", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewJournalSessionEditDefaultName() As String
            Get
                Return ResourceManager.GetString("NewJournalSessionEditDefaultName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewSessionDefaultName() As String
            Get
                Return ResourceManager.GetString("NewSessionDefaultName", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenSessionDialogFilter() As String
            Get
                Return ResourceManager.GetString("OpenSessionDialogFilter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpenSessionDialogTitle() As String
            Get
                Return ResourceManager.GetString("OpenSessionDialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PasteFailedDialogBody() As String
            Get
                Return ResourceManager.GetString("PasteFailedDialogBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PasteFailedDialogTitle() As String
            Get
                Return ResourceManager.GetString("PasteFailedDialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrePulseModeDisabledLabel() As String
            Get
                Return ResourceManager.GetString("PrePulseModeDisabledLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrePulseModeDisabledTooltip() As String
            Get
                Return ResourceManager.GetString("PrePulseModeDisabledTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrePulseModeEnabledLabel() As String
            Get
                Return ResourceManager.GetString("PrePulseModeEnabledLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrePulseModeEnabledTooltip() As String
            Get
                Return ResourceManager.GetString("PrePulseModeEnabledTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrePulseWaveWarningMessage() As String
            Get
                Return ResourceManager.GetString("PrePulseWaveWarningMessage", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProfileLinkToClipboardSuccessDialog_Body() As String
            Get
                Return ResourceManager.GetString("ProfileLinkToClipboardSuccessDialog_Body", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ProfileLinkToClipboardSuccessDialog_Title() As String
            Get
                Return ResourceManager.GetString("ProfileLinkToClipboardSuccessDialog_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PubKey() As String
            Get
                Return ResourceManager.GetString("PubKey", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TalbeliaDownloadUrl() As String
            Get
                Return ResourceManager.GetString("TalbeliaDownloadUrl", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TalbeliaEmailSupportLink() As String
            Get
                Return ResourceManager.GetString("TalbeliaEmailSupportLink", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TalbeliaFileSharingUrl() As String
            Get
                Return ResourceManager.GetString("TalbeliaFileSharingUrl", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TalbeliaPhoneSupportLink() As String
            Get
                Return ResourceManager.GetString("TalbeliaPhoneSupportLink", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TalbeliaSupportContact() As String
            Get
                Return ResourceManager.GetString("TalbeliaSupportContact", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TalbeliaWebsiteUrl() As String
            Get
                Return ResourceManager.GetString("TalbeliaWebsiteUrl", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReanalyzeWizardDialog_ProcessingStep_CalculationState() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_ProcessingStep_CalculationState", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReanalyzeWizardDialog_ProcessingStep_FinalizeState() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_ProcessingStep_FinalizeState", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReanalyzeWizardDialog_ProcessingStep_ProcessingState() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_ProcessingStep_ProcessingState", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReanalyzeWizardDialog_ProcessingStep_Title() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_ProcessingStep_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReanalyzeWizardDialog_ReviewStep_Title() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_ReviewStep_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReanalyzeWizardDialog_SelectSettingsStep_Title() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_SelectSettingsStep_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RegistrationLink() As String
            Get
                Return ResourceManager.GetString("RegistrationLink", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SaveConfirmationDialogBody() As String
            Get
                Return ResourceManager.GetString("SaveConfirmationDialogBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SaveConfirmationDialogTitle() As String
            Get
                Return ResourceManager.GetString("SaveConfirmationDialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SaveSessionDialogFilter() As String
            Get
                Return ResourceManager.GetString("SaveSessionDialogFilter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SaveSessionDialogTitle() As String
            Get
                Return ResourceManager.GetString("SaveSessionDialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionView_CopyStyleButton_WithHeader_Content() As String
            Get
                Return ResourceManager.GetString("SessionView_CopyStyleButton_WithHeader_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionView_CopyStyleButton_WithHeader_Tooltip() As String
            Get
                Return ResourceManager.GetString("SessionView_CopyStyleButton_WithHeader_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionView_CopyStyleButton_WithoutHeader_Content() As String
            Get
                Return ResourceManager.GetString("SessionView_CopyStyleButton_WithoutHeader_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionView_CopyStyleButton_WithoutHeader_Tooltip() As String
            Get
                Return ResourceManager.GetString("SessionView_CopyStyleButton_WithoutHeader_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionView_DeleteMultipleButton_DeleteAll_Content() As String
            Get
                Return ResourceManager.GetString("SessionView_DeleteMultipleButton_DeleteAll_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionView_DeleteMultipleButton_DeleteAll_Tooltip() As String
            Get
                Return ResourceManager.GetString("SessionView_DeleteMultipleButton_DeleteAll_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionView_DeleteMultipleButton_DeleteMultiple_Content() As String
            Get
                Return ResourceManager.GetString("SessionView_DeleteMultipleButton_DeleteMultiple_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionView_DeleteMultipleButton_DeleteMultiple_Tooltip() As String
            Get
                Return ResourceManager.GetString("SessionView_DeleteMultipleButton_DeleteMultiple_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionView_DeleteMultipleButton_DeleteSingle_Content() As String
            Get
                Return ResourceManager.GetString("SessionView_DeleteMultipleButton_DeleteSingle_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SessionView_DeleteMultipleButton_DeleteSingle_Tooltip() As String
            Get
                Return ResourceManager.GetString("SessionView_DeleteMultipleButton_DeleteSingle_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_AutoWaveDownloadEntry_Always() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_AutoWaveDownloadEntry_Always", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_AutoWaveDownloadEntry_MediumLengthOrLess() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_AutoWaveDownloadEntry_MediumLengthOrLess", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_AutoWaveDownloadEntry_Never() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_AutoWaveDownloadEntry_Never", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_AutoWaveDownloadEntry_ShortLengthOrLess() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_AutoWaveDownloadEntry_ShortLengthOrLess", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_AutoWaveDownloadEntry_Title() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_AutoWaveDownloadEntry_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_DapAreaUnitEntry_Title() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_DapAreaUnitEntry_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_DlpLengthUnitEntry_Title() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_DlpLengthUnitEntry_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_DoseRateTimeEntry_Title() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_DoseRateTimeEntry_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_DoseScalingEntry_OptionMicro() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_DoseScalingEntry_OptionMicro", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_DoseScalingEntry_OptionMilli() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_DoseScalingEntry_OptionMilli", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_DoseScalingEntry_OptionNone() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_DoseScalingEntry_OptionNone", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_DoseScalingEntry_Title() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_DoseScalingEntry_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_DoseUnitEntry_Title() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_DoseUnitEntry_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_PreferredVoltageTypeEntry_Title() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_PreferredVoltageTypeEntry_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_SelectMeasurementProfileButton_Title() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_SelectMeasurementProfileButton_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_SelectMeasurementProfileButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_SelectMeasurementProfileButton_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_UnitPositionEntry_OptionInHeader() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_UnitPositionEntry_OptionInHeader", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_UnitPositionEntry_OptionNextToValue() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_UnitPositionEntry_OptionNextToValue", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_UnitPositionEntry_Title() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_UnitPositionEntry_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenuViewModelListTitle() As String
            Get
                Return ResourceManager.GetString("SettingsMenuViewModelListTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenuViewModelMatrixTitle() As String
            Get
                Return ResourceManager.GetString("SettingsMenuViewModelMatrixTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShareSessionWithTalbeliaEmailSupportLink() As String
            Get
                Return ResourceManager.GetString("ShareSessionWithTalbeliaEmailSupportLink", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_AddProfiles_LoadingError_Message() As String
            Get
                Return ResourceManager.GetString("Toast_AddProfiles_LoadingError_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_AddProfiles_LoadingError_Title() As String
            Get
                Return ResourceManager.GetString("Toast_AddProfiles_LoadingError_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_AddSettingsProfileFailed_Text() As String
            Get
                Return ResourceManager.GetString("Toast_AddSettingsProfileFailed_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_AddSettingsProfileFailed_Title() As String
            Get
                Return ResourceManager.GetString("Toast_AddSettingsProfileFailed_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_AddSettingsProfileSuccess_Title() As String
            Get
                Return ResourceManager.GetString("Toast_AddSettingsProfileSuccess_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ApplyingSettingsFailed_Message() As String
            Get
                Return ResourceManager.GetString("Toast_ApplyingSettingsFailed_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ApplyingSettingsFailed_Title() As String
            Get
                Return ResourceManager.GetString("Toast_ApplyingSettingsFailed_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ClipboardCopy_Title() As String
            Get
                Return ResourceManager.GetString("Toast_ClipboardCopy_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_CompanionMode_ExcelTemplateNotFound() As String
            Get
                Return ResourceManager.GetString("Toast_CompanionMode_ExcelTemplateNotFound", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_CompanionModeError() As String
            Get
                Return ResourceManager.GetString("Toast_CompanionModeError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_DefaultCancelActionName_Text() As String
            Get
                Return ResourceManager.GetString("Toast_DefaultCancelActionName_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_DefaultPrimaryActionName_Text() As String
            Get
                Return ResourceManager.GetString("Toast_DefaultPrimaryActionName_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_DeleteJournalSession_Text() As String
            Get
                Return ResourceManager.GetString("Toast_DeleteJournalSession_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_DeleteJournalSession_Title() As String
            Get
                Return ResourceManager.GetString("Toast_DeleteJournalSession_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_DeleteJournalSessionFailed_Text() As String
            Get
                Return ResourceManager.GetString("Toast_DeleteJournalSessionFailed_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_DeleteJournalSessionFailed_Title() As String
            Get
                Return ResourceManager.GetString("Toast_DeleteJournalSessionFailed_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_DeleteSettingsProfileFailed_Text() As String
            Get
                Return ResourceManager.GetString("Toast_DeleteSettingsProfileFailed_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_DeleteSettingsProfileFailed_Title() As String
            Get
                Return ResourceManager.GetString("Toast_DeleteSettingsProfileFailed_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_EditSessionTitle_PrimaryButton_Text() As String
            Get
                Return ResourceManager.GetString("Toast_EditSessionTitle_PrimaryButton_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_EditSessionTitle_Title() As String
            Get
                Return ResourceManager.GetString("Toast_EditSessionTitle_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_EditSettingsProfileTitle_Title() As String
            Get
                Return ResourceManager.GetString("Toast_EditSettingsProfileTitle_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ExcelExportFailed_Message() As String
            Get
                Return ResourceManager.GetString("Toast_ExcelExportFailed_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ExcelExportFailed_Title() As String
            Get
                Return ResourceManager.GetString("Toast_ExcelExportFailed_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_Export_ExcelNotInstalled_Title() As String
            Get
                Return ResourceManager.GetString("Toast_Export_ExcelNotInstalled_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ExportLogsError_Title() As String
            Get
                Return ResourceManager.GetString("Toast_ExportLogsError_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ExportLogsSuccess_Title() As String
            Get
                Return ResourceManager.GetString("Toast_ExportLogsSuccess_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ExportSessionFailed_Text() As String
            Get
                Return ResourceManager.GetString("Toast_ExportSessionFailed_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ExportSessionFailed_Title() As String
            Get
                Return ResourceManager.GetString("Toast_ExportSessionFailed_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ExportSessionSuccess_Title() As String
            Get
                Return ResourceManager.GetString("Toast_ExportSessionSuccess_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ImportSessionAlreadyExistsInJournal_Text() As String
            Get
                Return ResourceManager.GetString("Toast_ImportSessionAlreadyExistsInJournal_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ImportSessionError_Title() As String
            Get
                Return ResourceManager.GetString("Toast_ImportSessionError_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ImportSessionSuccess_Text() As String
            Get
                Return ResourceManager.GetString("Toast_ImportSessionSuccess_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ImportSessionSuccess_Title() As String
            Get
                Return ResourceManager.GetString("Toast_ImportSessionSuccess_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ImportSessionToJournalFailed_Text() As String
            Get
                Return ResourceManager.GetString("Toast_ImportSessionToJournalFailed_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ImportSessionToJournalFailed_Title() As String
            Get
                Return ResourceManager.GetString("Toast_ImportSessionToJournalFailed_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_Klondike_ConnectViaWifiFailed_ConnectionAbortedError_Message() As String
            Get
                Return ResourceManager.GetString("Toast_Klondike_ConnectViaWifiFailed_ConnectionAbortedError_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_Klondike_ConnectViaWifiFailed_ConnectionAbortedError_Title() As String
            Get
                Return ResourceManager.GetString("Toast_Klondike_ConnectViaWifiFailed_ConnectionAbortedError_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_Klondike_ConnectViaWifiFailed_HelpButton_Text() As String
            Get
                Return ResourceManager.GetString("Toast_Klondike_ConnectViaWifiFailed_HelpButton_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_Klondike_ConnectViaWifiFailed_Message() As String
            Get
                Return ResourceManager.GetString("Toast_Klondike_ConnectViaWifiFailed_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_Klondike_ConnectViaWifiFailed_NoDeviceError_Message() As String
            Get
                Return ResourceManager.GetString("Toast_Klondike_ConnectViaWifiFailed_NoDeviceError_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_Klondike_ConnectViaWifiFailed_NoDeviceError_Title() As String
            Get
                Return ResourceManager.GetString("Toast_Klondike_ConnectViaWifiFailed_NoDeviceError_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_Klondike_ConnectViaWifiFailed_Title() As String
            Get
                Return ResourceManager.GetString("Toast_Klondike_ConnectViaWifiFailed_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_Klondike_ConnectViaWifiFailed_UnknownError_Message() As String
            Get
                Return ResourceManager.GetString("Toast_Klondike_ConnectViaWifiFailed_UnknownError_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_Klondike_ConnectViaWifiFailed_UnknownError_Title() As String
            Get
                Return ResourceManager.GetString("Toast_Klondike_ConnectViaWifiFailed_UnknownError_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_Klondike_ConnectViaWifiHelp_Message() As String
            Get
                Return ResourceManager.GetString("Toast_Klondike_ConnectViaWifiHelp_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_Klondike_ConnectViaWifiHelp_Title() As String
            Get
                Return ResourceManager.GetString("Toast_Klondike_ConnectViaWifiHelp_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_LanguageChange_Message() As String
            Get
                Return ResourceManager.GetString("Toast_LanguageChange_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_LanguageChange_Title() As String
            Get
                Return ResourceManager.GetString("Toast_LanguageChange_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_LoadSessionError_Title() As String
            Get
                Return ResourceManager.GetString("Toast_LoadSessionError_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_MeasuringIntoOlderSessionWarning_Text() As String
            Get
                Return ResourceManager.GetString("Toast_MeasuringIntoOlderSessionWarning_Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_MeasuringIntoOlderSessionWarning_Title() As String
            Get
                Return ResourceManager.GetString("Toast_MeasuringIntoOlderSessionWarning_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_Menu_OpenTargetError() As String
            Get
                Return ResourceManager.GetString("Toast_Menu_OpenTargetError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_OpenCustomTriggersError() As String
            Get
                Return ResourceManager.GetString("Toast_OpenCustomTriggersError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_PrePulseModeOn_Title() As String
            Get
                Return ResourceManager.GetString("Toast_PrePulseModeOn_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ReanalizingRawDataMissing_Body() As String
            Get
                Return ResourceManager.GetString("Toast_ReanalizingRawDataMissing_Body", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ReanalizingRawDataMissing_Title() As String
            Get
                Return ResourceManager.GetString("Toast_ReanalizingRawDataMissing_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_SessionBackup_MultipleRestoreErrors_Title() As String
            Get
                Return ResourceManager.GetString("Toast_SessionBackup_MultipleRestoreErrors_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_SessionBackup_RestoreError_Title() As String
            Get
                Return ResourceManager.GetString("Toast_SessionBackup_RestoreError_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_SetSettingsProfileTitle_Title() As String
            Get
                Return ResourceManager.GetString("Toast_SetSettingsProfileTitle_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ToShareASessionFirstOpenIt_Message() As String
            Get
                Return ResourceManager.GetString("Toast_ToShareASessionFirstOpenIt_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_ToShareASessionFirstOpenIt_Title() As String
            Get
                Return ResourceManager.GetString("Toast_ToShareASessionFirstOpenIt_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_TrialNotification_Message() As String
            Get
                Return ResourceManager.GetString("Toast_TrialNotification_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_TrialNotification_PrimaryAction() As String
            Get
                Return ResourceManager.GetString("Toast_TrialNotification_PrimaryAction", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_TrialNotification_SecondaryAction() As String
            Get
                Return ResourceManager.GetString("Toast_TrialNotification_SecondaryAction", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_TrialNotification_Title() As String
            Get
                Return ResourceManager.GetString("Toast_TrialNotification_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_WaveExportFailed_Message() As String
            Get
                Return ResourceManager.GetString("Toast_WaveExportFailed_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_WaveExportFailed_Title() As String
            Get
                Return ResourceManager.GetString("Toast_WaveExportFailed_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_WaveExportLimitReached_Message() As String
            Get
                Return ResourceManager.GetString("Toast_WaveExportLimitReached_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_WaveExportLimitReached_Title() As String
            Get
                Return ResourceManager.GetString("Toast_WaveExportLimitReached_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_WaveExportSucceeded_Message() As String
            Get
                Return ResourceManager.GetString("Toast_WaveExportSucceeded_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_WaveExportSucceeded_Title() As String
            Get
                Return ResourceManager.GetString("Toast_WaveExportSucceeded_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_WaveModeOn_Message() As String
            Get
                Return ResourceManager.GetString("Toast_WaveModeOn_Message", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_WaveModeOn_Title() As String
            Get
                Return ResourceManager.GetString("Toast_WaveModeOn_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Toast_WebsiteAccessor_OpenUrlError() As String
            Get
                Return ResourceManager.GetString("Toast_WebsiteAccessor_OpenUrlError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TouchLibraryUpdateDialog_CloseButtonDone_Content() As String
            Get
                Return ResourceManager.GetString("TouchLibraryUpdateDialog_CloseButtonDone_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TouchLibraryUpdateDialog_CloseButtonIgnore_Content() As String
            Get
                Return ResourceManager.GetString("TouchLibraryUpdateDialog_CloseButtonIgnore_Content", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TouchLibraryUpdateDialog_FirmwareOutdated_DialogMessage() As String
            Get
                Return ResourceManager.GetString("TouchLibraryUpdateDialog_FirmwareOutdated_DialogMessage", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TouchLibraryUpdateDialog_FirmwareOutdated_DialogTitle() As String
            Get
                Return ResourceManager.GetString("TouchLibraryUpdateDialog_FirmwareOutdated_DialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TouchLibraryUpdateDialog_LocalLibraryDeprecated_DialogMessage() As String
            Get
                Return ResourceManager.GetString("TouchLibraryUpdateDialog_LocalLibraryDeprecated_DialogMessage", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TouchLibraryUpdateDialog_LocalLibraryDeprecated_DialogTitle() As String
            Get
                Return ResourceManager.GetString("TouchLibraryUpdateDialog_LocalLibraryDeprecated_DialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TouchLibraryUpdateDialog_UpdateAvailable_DialogMessage() As String
            Get
                Return ResourceManager.GetString("TouchLibraryUpdateDialog_UpdateAvailable_DialogMessage", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TouchLibraryUpdateDialog_UpdateAvailable_DialogTitle() As String
            Get
                Return ResourceManager.GetString("TouchLibraryUpdateDialog_UpdateAvailable_DialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TrialNotificationPostponeBody() As String
            Get
                Return ResourceManager.GetString("TrialNotificationPostponeBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TrialNotificationPostponeTitle() As String
            Get
                Return ResourceManager.GetString("TrialNotificationPostponeTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsageStatistics_TelemetryLevel_CrashesOnly() As String
            Get
                Return ResourceManager.GetString("UsageStatistics_TelemetryLevel_CrashesOnly", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsageStatistics_TelemetryLevel_Full() As String
            Get
                Return ResourceManager.GetString("UsageStatistics_TelemetryLevel_Full", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsageStatistics_TelemetryLevel_NoData() As String
            Get
                Return ResourceManager.GetString("UsageStatistics_TelemetryLevel_NoData", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaveMessageWaveIsLongerThanWaveBuffer() As String
            Get
                Return ResourceManager.GetString("WaveMessageWaveIsLongerThanWaveBuffer", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaveModeDisabledLabel() As String
            Get
                Return ResourceManager.GetString("WaveModeDisabledLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaveModeDisabledTooltip() As String
            Get
                Return ResourceManager.GetString("WaveModeDisabledTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaveModeEnabledLabel() As String
            Get
                Return ResourceManager.GetString("WaveModeEnabledLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaveModeEnabledTooltip() As String
            Get
                Return ResourceManager.GetString("WaveModeEnabledTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaveRoiExtractionButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("WaveRoiExtractionButton_Tooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaveRoiExtractionButton_TooltipComboModeWarning() As String
            Get
                Return ResourceManager.GetString("WaveRoiExtractionButton_TooltipComboModeWarning", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaveRoiExtractionButton_TooltipWarning() As String
            Get
                Return ResourceManager.GetString("WaveRoiExtractionButton_TooltipWarning", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaveSuppressionOverrideButtonText() As String
            Get
                Return ResourceManager.GetString("WaveSuppressionOverrideButtonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaveSuppressionOverrideButtonTooltip() As String
            Get
                Return ResourceManager.GetString("WaveSuppressionOverrideButtonTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaveSuppressionRestoreButtonText() As String
            Get
                Return ResourceManager.GetString("WaveSuppressionRestoreButtonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaveSuppressionRestoreButtonTooltip() As String
            Get
                Return ResourceManager.GetString("WaveSuppressionRestoreButtonTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Activation_TrialModeSuspended() As String
            Get
                Return ResourceManager.GetString("Activation_TrialModeSuspended", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandLabelListProfileOnly() As String
            Get
                Return ResourceManager.GetString("CommandLabelListProfileOnly", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandLabelListShowAllValues() As String
            Get
                Return ResourceManager.GetString("CommandLabelListShowAllValues", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandTooltipAppendSnippetToComment() As String
            Get
                Return ResourceManager.GetString("CommandTooltipAppendSnippetToComment", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandTooltipListProfileOnly() As String
            Get
                Return ResourceManager.GetString("CommandTooltipListProfileOnly", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandTooltipListShowAll() As String
            Get
                Return ResourceManager.GetString("CommandTooltipListShowAll", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandTooltipSetAutoRoi() As String
            Get
                Return ResourceManager.GetString("CommandTooltipSetAutoRoi", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandTooltipWaveZoomIn() As String
            Get
                Return ResourceManager.GetString("CommandTooltipWaveZoomIn", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandTooltipWaveZoomOut() As String
            Get
                Return ResourceManager.GetString("CommandTooltipWaveZoomOut", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandTooltipWaveZoomReset() As String
            Get
                Return ResourceManager.GetString("CommandTooltipWaveZoomReset", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_RemoteKlondike_Legend() As String
            Get
                Return ResourceManager.GetString("ConnectionType_RemoteKlondike_Legend", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_RemoteKlondike_Title() As String
            Get
                Return ResourceManager.GetString("ConnectionType_RemoteKlondike_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_UsbKlondike_Legend() As String
            Get
                Return ResourceManager.GetString("ConnectionType_UsbKlondike_Legend", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConnectionType_UsbKlondike_Title() As String
            Get
                Return ResourceManager.GetString("ConnectionType_UsbKlondike_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EndOfExposureDelayOneLabel() As String
            Get
                Return ResourceManager.GetString("EndOfExposureDelayOneLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EndOfExposureDelayOneTooltip() As String
            Get
                Return ResourceManager.GetString("EndOfExposureDelayOneTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportLicenseFileFilter() As String
            Get
                Return ResourceManager.GetString("ImportLicenseFileFilter", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportLicensesDialogTitle() As String
            Get
                Return ResourceManager.GetString("ImportLicensesDialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicenseImportFailedDialogBody() As String
            Get
                Return ResourceManager.GetString("LicenseImportFailedDialogBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicenseImportFailedDialogTitle() As String
            Get
                Return ResourceManager.GetString("LicenseImportFailedDialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicenseImportSuccessDialogBody() As String
            Get
                Return ResourceManager.GetString("LicenseImportSuccessDialogBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LicenseImportSuccessDialogTitle() As String
            Get
                Return ResourceManager.GetString("LicenseImportSuccessDialogTitle", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Model_AddProfiles_CouldNotBeLoaded() As String
            Get
                Return ResourceManager.GetString("Model_AddProfiles_CouldNotBeLoaded", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Model_AddProfiles_ProfilesLoadingError() As String
            Get
                Return ResourceManager.GetString("Model_AddProfiles_ProfilesLoadingError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrePulseModeOnDialogBody() As String
            Get
                Return ResourceManager.GetString("PrePulseModeOnDialogBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PrePulseWaveMessageWarning() As String
            Get
                Return ResourceManager.GetString("PrePulseWaveMessageWarning", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingsMenu_SelectMeasurementProfile_DefaultValue() As String
            Get
                Return ResourceManager.GetString("SettingsMenu_SelectMeasurementProfile_DefaultValue", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TalbeliaFeedbackLink() As String
            Get
                Return ResourceManager.GetString("TalbeliaFeedbackLink", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerLevelFreeRunLabel() As String
            Get
                Return ResourceManager.GetString("TriggerLevelFreeRunLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerLevelFreeRunTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerLevelFreeRunTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerLevelHighLabel() As String
            Get
                Return ResourceManager.GetString("TriggerLevelHighLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerLevelHighTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerLevelHighTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerLevelLowDialogBody() As String
            Get
                Return ResourceManager.GetString("TriggerLevelLowDialogBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerLevelLowLabel() As String
            Get
                Return ResourceManager.GetString("TriggerLevelLowLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerLevelLowTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerLevelLowTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerLevelStandardLabel() As String
            Get
                Return ResourceManager.GetString("TriggerLevelStandardLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerLevelStandardTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerLevelStandardTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerSourceDoseDiodeLabel() As String
            Get
                Return ResourceManager.GetString("TriggerSourceDoseDiodeLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerSourceDoseDiodeTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerSourceDoseDiodeTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerSourceIonChamberLabel() As String
            Get
                Return ResourceManager.GetString("TriggerSourceIonChamberLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerSourceIonChamberTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerSourceIonChamberTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerSourceMultiSensorLabel() As String
            Get
                Return ResourceManager.GetString("TriggerSourceMultiSensorLabel", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TriggerSourceMultiSensorTooltip() As String
            Get
                Return ResourceManager.GetString("TriggerSourceMultiSensorTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateAvailable_Body() As String
            Get
                Return ResourceManager.GetString("UpdateAvailable_Body", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UpdateAvailable_Title() As String
            Get
                Return ResourceManager.GetString("UpdateAvailable_Title", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaveModeOnDialogBody() As String
            Get
                Return ResourceManager.GetString("WaveModeOnDialogBody", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WaveModeOnDialogTitle() As String
            Get
                Return ResourceManager.GetString("WaveModeOnDialogTitle", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
