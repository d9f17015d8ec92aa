Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class ViewResources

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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Talbelia.AccuGold.UI.ViewResources", GetType(ViewResources).Assembly)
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

        Public Shared ReadOnly Property AboutDialogWindow_Acknowledgements_Title() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_Acknowledgements_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_CheckForUpdatesButton_Content() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_CheckForUpdatesButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_CheckForUpdatesButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_CheckForUpdatesButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_Copyright() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_Copyright", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_ExportLogsButton_Content() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_ExportLogsButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_ExportLogsButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_ExportLogsButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_ExportLogsItem_Content() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_ExportLogsItem_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_OpenAccuGoldSupportLinkButton_Content() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_OpenAccuGoldSupportLinkButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_OpenAccuGoldSupportLinkButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_OpenAccuGoldSupportLinkButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_OpenDownloadLinkButton_Content() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_OpenDownloadLinkButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_OpenDownloadLinkButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_OpenDownloadLinkButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_OpenObdedexLinkButton_Content() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_OpenObdedexLinkButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_OpenObdedexLinkButton_Postfix() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_OpenObdedexLinkButton_Postfix", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_OpenObdedexLinkButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_OpenObdedexLinkButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_OpenTalbeliaLinkButton_Content() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_OpenTalbeliaLinkButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_OpenTalbeliaLinkButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_OpenTalbeliaLinkButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_OpenRawDataFolderButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_OpenRawDataFolderButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_OpenRawDataFolderItem_Content() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_OpenRawDataFolderItem_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_OpenUpdateLinkButton_Content() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_OpenUpdateLinkButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_OpenUpdateLinkButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_OpenUpdateLinkButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_Product_Corporate_Subtitle() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_Product_Corporate_Subtitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_Title() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_ActivateStep_ClipboardPasteButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_ActivateStep_ClipboardPasteButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_ActivateStep_ErrorMessage() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_ActivateStep_ErrorMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_ActivateStep_IncompatibleErrorMessage() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_ActivateStep_IncompatibleErrorMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_ActivateStep_SubTitle() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_ActivateStep_SubTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_ActivateStep_Title() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_ActivateStep_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_ActivateStep_UnlockButton_Content() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_ActivateStep_UnlockButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_ActivationStep_CloseButton_Content() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_ActivationStep_CloseButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_ActivationStep_Success_Description() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_ActivationStep_Success_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_ActivationStep_Success_Title() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_ActivationStep_Success_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_ComputerID_Label() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_ComputerID_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_OpenRegistrationLinkButton_Content() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_OpenRegistrationLinkButto" &
                        "n_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_OpenRegistrationLinkButton_Description() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_OpenRegistrationLinkButto" &
                        "n_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_OpenRegistrationLinkButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_OpenRegistrationLinkButto" &
                        "n_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_RegistrationLink_Label() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_RegistrationLink_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_Titel() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_Titel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_RegisterStep_OpenRegistrationButton_Content() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_RegisterStep_OpenRegistrationButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_RegisterStep_SubTitle() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_RegisterStep_SubTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_RegisterStep_Title() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_RegisterStep_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_StartStep_ActivationStepButton_Content() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_StartStep_ActivationStepButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_StartStep_ActivationStepButton_Description() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_StartStep_ActivationStepButton_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_StartStep_NextStepButton_Content() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_StartStep_NextStepButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_StartStep_NextStepButton_Description() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_StartStep_NextStepButton_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_StartStep_UnrequestedKeyHint_Text() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_StartStep_UnrequestedKeyHint_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_Support_Address() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_Support_Address", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_Support_Prefix() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_Support_Prefix", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_Title() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_CloseMenuButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_CloseMenuButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_CloseMenuButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AppMenu_CloseMenuButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_ConnectionButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_ConnectionButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Battery_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Battery_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_ConnectedSensors_Header() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_ConnectedSensors_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_ConnectedViaUSB_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_ConnectedViaUSB_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_ConnectedViaWifi_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_ConnectedViaWifi_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_DeviceInfo_AgHostVersion_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_DeviceInfo_AgHostVersion_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_DeviceInfo_Copy_Button_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_DeviceInfo_Copy_Button_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_DeviceInfo_Firmware_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_DeviceInfo_Firmware_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_DeviceInfo_Hardware_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_DeviceInfo_Hardware_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_DeviceInfo_Header() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_DeviceInfo_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_DeviceInfo_Image_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_DeviceInfo_Image_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_DeviceInfo_ProfileLibrary_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_DeviceInfo_ProfileLibrary_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_DeviceInfo_Ram_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_DeviceInfo_Ram_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_DeviceInfo_Serial_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_DeviceInfo_Serial_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_DisconnectButton_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_DisconnectButton_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Firmware_AutoUpdate_Button_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Firmware_AutoUpdate_Button_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Firmware_AutoUpdate_Subtitle() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Firmware_AutoUpdate_Subtitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Firmware_AutoUpdate_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Firmware_AutoUpdate_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Firmware_CurrentVersion_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Firmware_CurrentVersion_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Firmware_FactoryReset_Button_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Firmware_FactoryReset_Button_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Firmware_FactoryReset_Subtitle() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Firmware_FactoryReset_Subtitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Firmware_FactoryReset_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Firmware_FactoryReset_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Firmware_Header() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Firmware_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Firmware_ManualUpdate_Button_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Firmware_ManualUpdate_Button_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Firmware_ManualUpdate_Subtitle() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Firmware_ManualUpdate_Subtitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Firmware_ManualUpdate_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Firmware_ManualUpdate_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_General_Header() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_General_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_General_Journal_Import_Button_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_General_Journal_Import_Button_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_General_Journal_Subtitle() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_General_Journal_Subtitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_General_Journal_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_General_Journal_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_General_ProfileLibrary_Sync_Button_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_General_ProfileLibrary_Sync_Button_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Header_AGDM() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Header_AGDM", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Header_T3() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Header_T3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_DeviceDashboard_Status_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_DeviceDashboard_Status_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_ImportSessionButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_ImportSessionButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_ImportSessionButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AppMenu_ImportSessionButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Journal_DeleteSession_Tooltip() As String
            Get
                Return ResourceManager.GetString("AppMenu_Journal_DeleteSession_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Journal_EditSessionTitle_Tooltip() As String
            Get
                Return ResourceManager.GetString("AppMenu_Journal_EditSessionTitle_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Journal_ExportToFile_Tooltip() As String
            Get
                Return ResourceManager.GetString("AppMenu_Journal_ExportToFile_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Journal_FilterPresets_Entry_All() As String
            Get
                Return ResourceManager.GetString("AppMenu_Journal_FilterPresets_Entry_All", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Journal_FilterPresets_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_Journal_FilterPresets_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Journal_ImportSessionButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenu_Journal_ImportSessionButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Journal_SessionMetaData_MeasurementsLabel_Text() As String
            Get
                Return ResourceManager.GetString("AppMenu_Journal_SessionMetaData_MeasurementsLabel_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Journal_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_Journal_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_JournalButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_JournalButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_JournalEmptyPage_DescriptionLine1_Text() As String
            Get
                Return ResourceManager.GetString("AppMenu_JournalEmptyPage_DescriptionLine1_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_JournalEmptyPage_DescriptionLine2_Text() As String
            Get
                Return ResourceManager.GetString("AppMenu_JournalEmptyPage_DescriptionLine2_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_JournalEmptyPage_Footer_Text() As String
            Get
                Return ResourceManager.GetString("AppMenu_JournalEmptyPage_Footer_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_JournalEmptyPage_NewSessionButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_JournalEmptyPage_NewSessionButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_JournalEmptyPage_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_JournalEmptyPage_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_JournalPageControl_NextPageButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenu_JournalPageControl_NextPageButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_JournalPageControl_PreviousPageButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenu_JournalPageControl_PreviousPageButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_ManageAgTouchButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_ManageAgTouchButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_ManageConnectionButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_ManageConnectionButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_ManualSetting_TriggerHeader() As String
            Get
                Return ResourceManager.GetString("AppMenu_ManualSetting_TriggerHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_ManualSettings_AddToProfileFavoritesButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_ManualSettings_AddToProfileFavoritesButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_ManualSettings_ApplyButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_ManualSettings_ApplyButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_ManualSettings_CancelButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_ManualSettings_CancelButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_ManualSettings_CopyLinkButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_ManualSettings_CopyLinkButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_ManualSettings_Header() As String
            Get
                Return ResourceManager.GetString("AppMenu_ManualSettings_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_ManualSettings_TriggerSensorSelection_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_ManualSettings_TriggerSensorSelection_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_ManualSettingsButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_ManualSettingsButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_MeasuringSettings_Header() As String
            Get
                Return ResourceManager.GetString("AppMenu_MeasuringSettings_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_NewSessionButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_NewSessionButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_NewSessionButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AppMenu_NewSessionButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_AddToFavoritesButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_AddToFavoritesButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_ApplyButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_ApplyButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_BackButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_BackButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_CancelButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_CancelButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_ClipboardLinkButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_ClipboardLinkButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_EmptyList_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_EmptyList_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_FilterPresets_Entry_All() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_FilterPresets_Entry_All", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_FilterPresets_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_FilterPresets_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_HomeButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_HomeButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_ManageProfilesButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_ManageProfilesButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_ProfileFileNotFoundWarning_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_ProfileFileNotFoundWarning_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_ProfileMetaData_Anode_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_ProfileMetaData_Anode_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_ProfileMetaData_Conditions_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_ProfileMetaData_Conditions_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_ProfileMetaData_ExtractedRegion_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_ProfileMetaData_ExtractedRegion_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_ProfileMetaData_Filter_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_ProfileMetaData_Filter_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_ProfileMetaData_Manufacturer_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_ProfileMetaData_Manufacturer_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_ProfileMetaData_Model_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_ProfileMetaData_Model_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_ProfileMetaData_Sensor_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_ProfileMetaData_Sensor_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetMenu_RemoveFromFavoritesButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetMenu_RemoveFromFavoritesButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_PresetsButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_PresetsButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_ProfileFavoritesButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_ProfileFavoritesButton_Content", resourceCulture)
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

        Public Shared ReadOnly Property AppMenu_ProfileFavoritesMenu_EmptyList_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_ProfileFavoritesMenu_EmptyList_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_SaveAsSessionButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_SaveAsSessionButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_SaveAsSessionButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AppMenu_SaveAsSessionButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_SaveSessionButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_SaveSessionButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_SaveSessionButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AppMenu_SaveSessionButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Session_Header() As String
            Get
                Return ResourceManager.GetString("AppMenu_Session_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_AutoQickStartSelection_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_AutoQickStartSelection_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_AutoQickStartSelection_OptionOff_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_AutoQickStartSelection_OptionOff_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_AutoQickStartSelection_OptionOn_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_AutoQickStartSelection_OptionOn_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_AutoWaveDownload_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_AutoWaveDownload_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_GeneralSettings_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_GeneralSettings_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_Header() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_ImportProfileLibrary_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_ImportProfileLibrary_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_ImportProfileLibrary_OpenButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_ImportProfileLibrary_OpenButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_ImportProfileLibrary_OpenButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_ImportProfileLibrary_OpenButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_LanguageSelection_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_LanguageSelection_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_LanguageSelection_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_LanguageSelection_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_ListSettings_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_ListSettings_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_MeasurmentSettings_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_MeasurmentSettings_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_QuickStartDap_OptionOff_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_QuickStartDap_OptionOff_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_QuickStartDap_OptionOn_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_QuickStartDap_OptionOn_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_QuickStartDapAsIc_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_QuickStartDapAsIc_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_QuickStartDlp_OptionOff_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_QuickStartDlp_OptionOff_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_QuickStartDlp_OptionOn_Label() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_QuickStartDlp_OptionOn_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_QuickStartDlpAsIc_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_QuickStartDlpAsIc_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_Settings_QuickStartSettings_Title() As String
            Get
                Return ResourceManager.GetString("AppMenu_Settings_QuickStartSettings_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenu_SettingsButton_Content() As String
            Get
                Return ResourceManager.GetString("AppMenu_SettingsButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenuBar_HelpMenuButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenuBar_HelpMenuButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenuBar_HelpSubMenu_PrivacySubMenu_Text() As String
            Get
                Return ResourceManager.GetString("AppMenuBar_HelpSubMenu_PrivacySubMenu_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenuBar_SessionMenuButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenuBar_SessionMenuButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenuBar_SessionSubMenu_ExportButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenuBar_SessionSubMenu_ExportButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenuBar_SessionSubMenu_ImportButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenuBar_SessionSubMenu_ImportButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenuBar_SessionSubMenu_NewButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenuBar_SessionSubMenu_NewButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenuBar_SessionSubMenu_NewSubMenu_FileSessionButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenuBar_SessionSubMenu_NewSubMenu_FileSessionButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenuBar_SessionSubMenu_NewSubMenu_JournalSessionButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenuBar_SessionSubMenu_NewSubMenu_JournalSessionButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenuBar_SessionSubMenu_OpenFromFileButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenuBar_SessionSubMenu_OpenFromFileButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenuBar_SessionSubMenu_SaveAsButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenuBar_SessionSubMenu_SaveAsButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenuBar_SessionSubMenu_SaveButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenuBar_SessionSubMenu_SaveButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenuBar_SessionSubMenu_SessionsButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenuBar_SessionSubMenu_SessionsButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppMenuBar_StartMenuButton_Text() As String
            Get
                Return ResourceManager.GetString("AppMenuBar_StartMenuButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommentsView_AppendSnippetButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CommentsView_AppendSnippetButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommentsView_CarryOverButton_Content() As String
            Get
                Return ResourceManager.GetString("CommentsView_CarryOverButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommentsView_ClipboardCopyButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CommentsView_ClipboardCopyButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommentsView_ClipboardPasteButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CommentsView_ClipboardPasteButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommentsView_Comment_Title() As String
            Get
                Return ResourceManager.GetString("CommentsView_Comment_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommentsView_Comment_Tooltip() As String
            Get
                Return ResourceManager.GetString("CommentsView_Comment_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommentsView_Comment_Watermark() As String
            Get
                Return ResourceManager.GetString("CommentsView_Comment_Watermark", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommentsView_Header() As String
            Get
                Return ResourceManager.GetString("CommentsView_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_ExcelLink_EnableAutoSendButton_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_ExcelLink_EnableAutoSendButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_ExcelLink_ExportFormatHeaderButton_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_ExcelLink_ExportFormatHeaderButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_ExcelLink_Header() As String
            Get
                Return ResourceManager.GetString("CompanionView_ExcelLink_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_ExcelLink_HelpIcon_Popup() As String
            Get
                Return ResourceManager.GetString("CompanionView_ExcelLink_HelpIcon_Popup", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_ExcelLink_HelpIcon_Tooltip() As String
            Get
                Return ResourceManager.GetString("CompanionView_ExcelLink_HelpIcon_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_ExcelLink_RescanButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CompanionView_ExcelLink_RescanButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_ExcelLink_SetStartingCellButton_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_ExcelLink_SetStartingCellButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_ExcelLink_SetStartingCellButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CompanionView_ExcelLink_SetStartingCellButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_ExcelLink_SetStartingCellButton_Watermark() As String
            Get
                Return ResourceManager.GetString("CompanionView_ExcelLink_SetStartingCellButton_Watermark", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_ExitCompanionModeButton_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_ExitCompanionModeButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_ExitCompanionModeButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CompanionView_ExitCompanionModeButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_ExportWaveButton_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_ExportWaveButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_PreviewWave_EmptyWarning() As String
            Get
                Return ResourceManager.GetString("CompanionView_PreviewWave_EmptyWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_PreviewWave_Title() As String
            Get
                Return ResourceManager.GetString("CompanionView_PreviewWave_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_PreviewWave_Tooltip() As String
            Get
                Return ResourceManager.GetString("CompanionView_PreviewWave_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_SendAllMeasurementsButton_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_SendAllMeasurementsButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_SendAllMeasurementsButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CompanionView_SendAllMeasurementsButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_SendSelectedMeasurementButton_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_SendSelectedMeasurementButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_SendSelectedMeasurementButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CompanionView_SendSelectedMeasurementButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_ColumnEditorHint_Button_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_ColumnEditorHint_Button_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_ColumnEditorHint_Title() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_ColumnEditorHint_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_CopyButton_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_CopyButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_CopyButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_CopyButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_DeleteButton_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_DeleteButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_DeleteButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_DeleteButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_LoadingPlaceholder() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_LoadingPlaceholder", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_OpenColumnEditorButton_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_OpenColumnEditorButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_OpenColumnEditorButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_OpenColumnEditorButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_OpenUnitsMenuButton_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_OpenUnitsMenuButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_OpenUnitsMenuButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_OpenUnitsMenuButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_SelectAllButton_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_SelectAllButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_SelectAllButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_SelectAllButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_SelectProfileButton_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_SelectProfileButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_SelectProfileButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_SelectProfileButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_UndoDeleteButton_Content() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_UndoDeleteButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanionView_Table_UndoDeleteButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("CompanionView_Table_UndoDeleteButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_CalibrationMenu_Tooltip() As String
            Get
                Return ResourceManager.GetString("DeviceBar_CalibrationMenu_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_CancelPendingSleepButton_Content() As String
            Get
                Return ResourceManager.GetString("DeviceBar_CancelPendingSleepButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_ConnectButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("DeviceBar_ConnectButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_ConnectionSwitchButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("DeviceBar_ConnectionSwitchButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_DeviceConnectionButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("DeviceBar_DeviceConnectionButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_DeviceOptionalSettingsButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("DeviceBar_DeviceOptionalSettingsButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_DeviceSettingsButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("DeviceBar_DeviceSettingsButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_DisconnectButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("DeviceBar_DisconnectButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_EndDelaySettingsButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("DeviceBar_EndDelaySettingsButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_ManualRecordingStartButton_Content() As String
            Get
                Return ResourceManager.GetString("DeviceBar_ManualRecordingStartButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_ManualRecordingStopButton_Content() As String
            Get
                Return ResourceManager.GetString("DeviceBar_ManualRecordingStopButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_SettingsMenuFlyout_DynamicStopTrigger_Title() As String
            Get
                Return ResourceManager.GetString("DeviceBar_SettingsMenuFlyout_DynamicStopTrigger_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_SettingsMenuFlyout_ExposureEndDelay_Title() As String
            Get
                Return ResourceManager.GetString("DeviceBar_SettingsMenuFlyout_ExposureEndDelay_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_SettingsMenuFlyout_IsPrePulseEnabled_Title() As String
            Get
                Return ResourceManager.GetString("DeviceBar_SettingsMenuFlyout_IsPrePulseEnabled_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_SettingsMenuFlyout_IsWaveModeEnabled_Title() As String
            Get
                Return ResourceManager.GetString("DeviceBar_SettingsMenuFlyout_IsWaveModeEnabled_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_SettingsMenuFlyout_Title() As String
            Get
                Return ResourceManager.GetString("DeviceBar_SettingsMenuFlyout_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_SettingsMenuFlyout_TriggerLevel_Title() As String
            Get
                Return ResourceManager.GetString("DeviceBar_SettingsMenuFlyout_TriggerLevel_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_SettingsMenuFlyout_TriggerSource_Title() As String
            Get
                Return ResourceManager.GetString("DeviceBar_SettingsMenuFlyout_TriggerSource_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_SkipStabilizationButton_Content() As String
            Get
                Return ResourceManager.GetString("DeviceBar_SkipStabilizationButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceBar_SkipStabilizationKlondikeButton_Content() As String
            Get
                Return ResourceManager.GetString("DeviceBar_SkipStabilizationKlondikeButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceOptionalSettingsFlyout_EndDelay() As String
            Get
                Return ResourceManager.GetString("DeviceOptionalSettingsFlyout_EndDelay", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceOptionalSettingsFlyout_ExtraAl() As String
            Get
                Return ResourceManager.GetString("DeviceOptionalSettingsFlyout_ExtraAl", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceOptionalSettingsFlyout_NoPaddle() As String
            Get
                Return ResourceManager.GetString("DeviceOptionalSettingsFlyout_NoPaddle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DevMode_Banner_Title() As String
            Get
                Return ResourceManager.GetString("DevMode_Banner_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DragAndDropDataGridCellsBehavior_Tooltip() As String
            Get
                Return ResourceManager.GetString("DragAndDropDataGridCellsBehavior_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FavoritesView_LibraryProfiles_Header() As String
            Get
                Return ResourceManager.GetString("FavoritesView_LibraryProfiles_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FavoritesView_SettingsProfiles_Header() As String
            Get
                Return ResourceManager.GetString("FavoritesView_SettingsProfiles_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Generic_Settings_Disabled() As String
            Get
                Return ResourceManager.GetString("Generic_Settings_Disabled", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Generic_Settings_Enabled() As String
            Get
                Return ResourceManager.GetString("Generic_Settings_Enabled", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InstallationErrorDialog_OkButton_Content() As String
            Get
                Return ResourceManager.GetString("InstallationErrorDialog_OkButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InstallationErrorDialog_Subtitle() As String
            Get
                Return ResourceManager.GetString("InstallationErrorDialog_Subtitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InstallationErrorDialog_Title() As String
            Get
                Return ResourceManager.GetString("InstallationErrorDialog_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_About_LinksGroup_Header() As String
            Get
                Return ResourceManager.GetString("MainMenu_About_LinksGroup_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_CloseAppButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_CloseAppButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_FindAnswersHeader() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_FindAnswersHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_OpenAboutButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_OpenAboutButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_OpenActivationButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_OpenActivationButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_OpenActivationButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_OpenActivationButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_OpenManualButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_OpenManualButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_OpenManualButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_OpenManualButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_PrivacyStatementButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_PrivacyStatementButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_ShowUsageStatisticsButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_ShowUsageStatisticsButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_ShowUsageStatisticsButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_ShowUsageStatisticsButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_Title() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_UploadDataToTalbeliaButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_UploadDataToTalbeliaButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_UploadDataToTalbeliaButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_UploadDataToTalbeliaButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_NewSessionButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MainMenu_NewSessionButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_OpenSessionButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_OpenSessionButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_OpenSessionButton_Hotkey() As String
            Get
                Return ResourceManager.GetString("MainMenu_OpenSessionButton_Hotkey", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_ShowStartScreenButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_ShowStartScreenButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Title() As String
            Get
                Return ResourceManager.GetString("MainMenu_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_AppTitle() As String
            Get
                Return ResourceManager.GetString("MainWindow_AppTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_DeleteButton_Label() As String
            Get
                Return ResourceManager.GetString("MainWindow_DeleteButton_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_DeleteButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MainWindow_DeleteButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_LoadingToast_Title() As String
            Get
                Return ResourceManager.GetString("MainWindow_LoadingToast_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_MainMenu_Tooltip() As String
            Get
                Return ResourceManager.GetString("MainWindow_MainMenu_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_QuickNavigation_NextButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MainWindow_QuickNavigation_NextButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_QuickNavigation_PreviousButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MainWindow_QuickNavigation_PreviousButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_TabList_Title() As String
            Get
                Return ResourceManager.GetString("MainWindow_TabList_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_TabMeasure_Title() As String
            Get
                Return ResourceManager.GetString("MainWindow_TabMeasure_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_TabSensors_Title() As String
            Get
                Return ResourceManager.GetString("MainWindow_TabSensors_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_TabWave_Title() As String
            Get
                Return ResourceManager.GetString("MainWindow_TabWave_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_Titlebar_SessionIndicator_Tooltip_File() As String
            Get
                Return ResourceManager.GetString("MainWindow_Titlebar_SessionIndicator_Tooltip_File", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_Titlebar_SessionIndicator_Tooltip_Journal() As String
            Get
                Return ResourceManager.GetString("MainWindow_Titlebar_SessionIndicator_Tooltip_Journal", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_UndoDeleteButton_Label() As String
            Get
                Return ResourceManager.GetString("MainWindow_UndoDeleteButton_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_UndoDeleteButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MainWindow_UndoDeleteButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_WindowCommands_HelpMenuButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MainWindow_WindowCommands_HelpMenuButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_WindowCommands_SwitchLanguageButton_OptionChinese() As String
            Get
                Return ResourceManager.GetString("MainWindow_WindowCommands_SwitchLanguageButton_OptionChinese", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_WindowCommands_SwitchLanguageButton_OptionEnglish() As String
            Get
                Return ResourceManager.GetString("MainWindow_WindowCommands_SwitchLanguageButton_OptionEnglish", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_WindowCommands_SwitchLanguageButton_OptionGerman() As String
            Get
                Return ResourceManager.GetString("MainWindow_WindowCommands_SwitchLanguageButton_OptionGerman", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_WindowCommands_SwitchLanguageButton_OptionLithuanian() As String
            Get
                Return ResourceManager.GetString("MainWindow_WindowCommands_SwitchLanguageButton_OptionLithuanian", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_WindowCommands_SwitchLanguageButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MainWindow_WindowCommands_SwitchLanguageButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow_WindowCommands_ToggleCompanionModeButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MainWindow_WindowCommands_ToggleCompanionModeButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MatrixProfileMenu_AddButton_Content() As String
            Get
                Return ResourceManager.GetString("MatrixProfileMenu_AddButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MatrixProfileMenu_EditButton_Content() As String
            Get
                Return ResourceManager.GetString("MatrixProfileMenu_EditButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MatrixProfileMenu_EditButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MatrixProfileMenu_EditButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MatrixWindow_StayOnTopButton_Content() As String
            Get
                Return ResourceManager.GetString("MatrixWindow_StayOnTopButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MatrixWindow_Title() As String
            Get
                Return ResourceManager.GetString("MatrixWindow_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementHeaderView_MeasurementProfile_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementHeaderView_MeasurementProfile_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementTile_CopyButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementTile_CopyButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementTile_DragDropHint_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementTile_DragDropHint_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementTile_EditMenu_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementTile_EditMenu_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementView_OpenMatrixDialogWindowButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementView_OpenMatrixDialogWindowButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementView_PreviewWave_BandwithFilter_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementView_PreviewWave_BandwithFilter_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementView_PreviewWave_EmptyWarning() As String
            Get
                Return ResourceManager.GetString("MeasurementView_PreviewWave_EmptyWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementView_PreviewWave_Title() As String
            Get
                Return ResourceManager.GetString("MeasurementView_PreviewWave_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementView_PreviewWave_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementView_PreviewWave_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReanalyzeWizardDialog_ReviewStep_AcceptButton_Content() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_ReviewStep_AcceptButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReanalyzeWizardDialog_ReviewStep_CancelButton_Content() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_ReviewStep_CancelButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReanalyzeWizardDialog_ReviewStep_ContainsChildsMessage() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_ReviewStep_ContainsChildsMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReanalyzeWizardDialog_ReviewStep_NotSuccessfulMessage() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_ReviewStep_NotSuccessfulMessage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReanalyzeWizardDialog_ReviewStep_ReviewResultsHint() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_ReviewStep_ReviewResultsHint", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReanalyzeWizardDialog_ReviewStep_SettingsButton_Content() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_ReviewStep_SettingsButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReanalyzeWizardDialog_ReviewStep_StartOverButton_Content() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_ReviewStep_StartOverButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReanalyzeWizardDialog_SelectSettingsStep_CancelButton_Content() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_SelectSettingsStep_CancelButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReanalyzeWizardDialog_SelectSettingsStep_StartButton_Content() As String
            Get
                Return ResourceManager.GetString("ReanalyzeWizardDialog_SelectSettingsStep_StartButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_ColumnEditorHint_Button_Content() As String
            Get
                Return ResourceManager.GetString("SessionListView_ColumnEditorHint_Button_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_ColumnEditorHint_Title() As String
            Get
                Return ResourceManager.GetString("SessionListView_ColumnEditorHint_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_ColumnHeaderMenu_AddColumn_Label() As String
            Get
                Return ResourceManager.GetString("SessionListView_ColumnHeaderMenu_AddColumn_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_ColumnHeaderMenu_AddColumn_Tooltip() As String
            Get
                Return ResourceManager.GetString("SessionListView_ColumnHeaderMenu_AddColumn_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_ColumnHeaderMenu_RemoveColumn_Label() As String
            Get
                Return ResourceManager.GetString("SessionListView_ColumnHeaderMenu_RemoveColumn_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_ColumnHeaderMenu_SwitchColumn_Label() As String
            Get
                Return ResourceManager.GetString("SessionListView_ColumnHeaderMenu_SwitchColumn_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_CopyButton_Content() As String
            Get
                Return ResourceManager.GetString("SessionListView_CopyButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_CopyButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("SessionListView_CopyButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_DeleteButton_Content() As String
            Get
                Return ResourceManager.GetString("SessionListView_DeleteButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_DeleteButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("SessionListView_DeleteButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_ExportAllMeasurementsButton_Content() As String
            Get
                Return ResourceManager.GetString("SessionListView_ExportAllMeasurementsButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_ExportAllMeasurementsButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("SessionListView_ExportAllMeasurementsButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_LoadingPlaceholder() As String
            Get
                Return ResourceManager.GetString("SessionListView_LoadingPlaceholder", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_OpenColumnEditorButton_Content() As String
            Get
                Return ResourceManager.GetString("SessionListView_OpenColumnEditorButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_OpenColumnEditorButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("SessionListView_OpenColumnEditorButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_OpenUnitsMenuButton_Content() As String
            Get
                Return ResourceManager.GetString("SessionListView_OpenUnitsMenuButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_OpenUnitsMenuButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("SessionListView_OpenUnitsMenuButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_SelectAllButton_Content() As String
            Get
                Return ResourceManager.GetString("SessionListView_SelectAllButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_SelectAllButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("SessionListView_SelectAllButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_SelectProfileButton_Content() As String
            Get
                Return ResourceManager.GetString("SessionListView_SelectProfileButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_SelectProfileButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("SessionListView_SelectProfileButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_UndoDeleteButton_Content() As String
            Get
                Return ResourceManager.GetString("SessionListView_UndoDeleteButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListView_UndoDeleteButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("SessionListView_UndoDeleteButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingsProfiles_DeleteCommand_Text() As String
            Get
                Return ResourceManager.GetString("SettingsProfiles_DeleteCommand_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingsProfiles_EditTitleCommand_Text() As String
            Get
                Return ResourceManager.GetString("SettingsProfiles_EditTitleCommand_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShareRawSessionDialog_CloseDialogButton_Text() As String
            Get
                Return ResourceManager.GetString("ShareRawSessionDialog_CloseDialogButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShareRawSessionDialog_NotifyTalbeliaButton_Text() As String
            Get
                Return ResourceManager.GetString("ShareRawSessionDialog_NotifyTalbeliaButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShareRawSessionDialog_NotifyTalbeliaDescription_Text() As String
            Get
                Return ResourceManager.GetString("ShareRawSessionDialog_NotifyTalbeliaDescription_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShareRawSessionDialog_RequestUploadLinkDescription_Title() As String
            Get
                Return ResourceManager.GetString("ShareRawSessionDialog_RequestUploadLinkDescription_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShareRawSessionDialog_SaveRawSessionButton_Text() As String
            Get
                Return ResourceManager.GetString("ShareRawSessionDialog_SaveRawSessionButton_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShareRawSessionDialog_SaveRawSessionDescription_Text() As String
            Get
                Return ResourceManager.GetString("ShareRawSessionDialog_SaveRawSessionDescription_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShareRawSessionDialog_SaveRawSessionDescription_Title() As String
            Get
                Return ResourceManager.GetString("ShareRawSessionDialog_SaveRawSessionDescription_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShareRawSessionDialog_Subtitle() As String
            Get
                Return ResourceManager.GetString("ShareRawSessionDialog_Subtitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShareRawSessionDialog_Title() As String
            Get
                Return ResourceManager.GetString("ShareRawSessionDialog_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShareRawSessionDialog_UploadRawSessionDescription_Text() As String
            Get
                Return ResourceManager.GetString("ShareRawSessionDialog_UploadRawSessionDescription_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShareRawSessionDialog_UploadRawSessionDescription_Title() As String
            Get
                Return ResourceManager.GetString("ShareRawSessionDialog_UploadRawSessionDescription_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_ApplicationTitle() As String
            Get
                Return ResourceManager.GetString("StartScreen_ApplicationTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Connection_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_Connection_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Continue_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_Continue_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_ExcelCompanion_ToggleButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_ExcelCompanion_ToggleButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_ExcelCompanion_ToggleButton_OffLabel() As String
            Get
                Return ResourceManager.GetString("StartScreen_ExcelCompanion_ToggleButton_OffLabel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_ExcelCompanion_ToggleButton_OnLabel() As String
            Get
                Return ResourceManager.GetString("StartScreen_ExcelCompanion_ToggleButton_OnLabel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Help_ContactSupportGroup_Header() As String
            Get
                Return ResourceManager.GetString("StartScreen_Help_ContactSupportGroup_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Journal_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_Journal_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_LastProfiles_LastUsed_Header() As String
            Get
                Return ResourceManager.GetString("StartScreen_LastProfiles_LastUsed_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_LastProfiles_Name_Header() As String
            Get
                Return ResourceManager.GetString("StartScreen_LastProfiles_Name_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_LastProfiles_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_LastProfiles_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_LastSessions_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_LastSessions_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ConnectUsbButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ConnectUsbButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ConnectUsbButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ConnectUsbButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ConnectWifiButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ConnectWifiButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ConnectWifiButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ConnectWifiButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ContinueButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ContinueButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_Favorites_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_Favorites_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Option_Api_Label() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Option_Api_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Option_Api_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Option_Api_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Option_Simulator_Label() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Option_Simulator_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Option_Simulator_Reanalyze_Label() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Option_Simulator_Reanalyze_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Option_Simulator_Reanalyze_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Option_Simulator_Reanalyze_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Option_Simulator_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Option_Simulator_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Option_USB_Label() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Option_USB_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Option_USB_T3_Label() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Option_USB_T3_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Option_USB_T3_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Option_USB_T3_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Option_USB_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Option_USB_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Option_Wifi_Label() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Option_Wifi_Label", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Option_Wifi_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Option_Wifi_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Subtitle() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Subtitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_InterfaceSelection_Warning() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_InterfaceSelection_Warning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ModeSelection_Custom_Subtitle() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ModeSelection_Custom_Subtitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ModeSelection_Custom_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ModeSelection_Custom_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ModeSelection_Custom_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ModeSelection_Custom_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ModeSelection_Manual_Subtitle() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ModeSelection_Manual_Subtitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ModeSelection_Manual_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ModeSelection_Manual_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ModeSelection_Manual_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ModeSelection_Manual_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ModeSelection_Preset_Subtitle() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ModeSelection_Preset_Subtitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ModeSelection_Preset_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ModeSelection_Preset_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ModeSelection_Preset_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ModeSelection_Preset_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_ModeSelection_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_ModeSelection_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_MoreProfilesButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_MoreProfilesButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_OpenCustomTriggersButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_OpenCustomTriggersButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_OpenCustomTriggersButton_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_OpenCustomTriggersButton_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_OpenCustomTriggersButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_OpenCustomTriggersButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_OpenSessionButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_OpenSessionButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_OpenSessionButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_OpenSessionButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_MainActions_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_MainActions_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Menu_AboutButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_Menu_AboutButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Menu_HelpButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_Menu_HelpButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Menu_HomeButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_Menu_HomeButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Menu_OpenButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_Menu_OpenButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_NewMeasurements_FavoriteTab_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_NewMeasurements_FavoriteTab_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_NewMeasurements_RecentProfilesTab_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_NewMeasurements_RecentProfilesTab_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_NewMeasurements_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_NewMeasurements_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_OpenActivationButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_OpenActivationButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_OpenActivationButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_OpenActivationButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Presets_Header() As String
            Get
                Return ResourceManager.GetString("StartScreen_Presets_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Presets_LastProfilesList_LastAccessed_Header() As String
            Get
                Return ResourceManager.GetString("StartScreen_Presets_LastProfilesList_LastAccessed_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Presets_LastProfilesList_Name_Header() As String
            Get
                Return ResourceManager.GetString("StartScreen_Presets_LastProfilesList_Name_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Presets_OpenButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_Presets_OpenButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Presets_OpenButton_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_Presets_OpenButton_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Presets_OpenButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_Presets_OpenButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Presets_StandardProfilesList_Name_Header() As String
            Get
                Return ResourceManager.GetString("StartScreen_Presets_StandardProfilesList_Name_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Presets_StandardProfilesList_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_Presets_StandardProfilesList_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Presets_Tree_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_Presets_Tree_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Product_Corporate_OpenWebsiteButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_Product_Corporate_OpenWebsiteButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Product_Corporate_Subtitle() As String
            Get
                Return ResourceManager.GetString("StartScreen_Product_Corporate_Subtitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Product_Name() As String
            Get
                Return ResourceManager.GetString("StartScreen_Product_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_ProfileFavorites_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_ProfileFavorites_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_ReachOutMessages_OpenUrlButton_Content() As String
            Get
                Return ResourceManager.GetString("StartScreen_ReachOutMessages_OpenUrlButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_ReachOutMessages_OpenUrlButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("StartScreen_ReachOutMessages_OpenUrlButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_ReachOutMessages_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_ReachOutMessages_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Title() As String
            Get
                Return ResourceManager.GetString("StartScreen_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartScreen_Version_Name() As String
            Get
                Return ResourceManager.GetString("StartScreen_Version_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TouchLibraryUpdateDialog_CloseButton_Content() As String
            Get
                Return ResourceManager.GetString("TouchLibraryUpdateDialog_CloseButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TouchLibraryUpdateDialog_UpdateButton_Content() As String
            Get
                Return ResourceManager.GetString("TouchLibraryUpdateDialog_UpdateButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdateNotificationToast_DeclineButton_Content() As String
            Get
                Return ResourceManager.GetString("UpdateNotificationToast_DeclineButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdateNotificationToast_DeclineButton_Description() As String
            Get
                Return ResourceManager.GetString("UpdateNotificationToast_DeclineButton_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdateNotificationToast_PostponeButton_Content() As String
            Get
                Return ResourceManager.GetString("UpdateNotificationToast_PostponeButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdateNotificationToast_PostponeButton_Description() As String
            Get
                Return ResourceManager.GetString("UpdateNotificationToast_PostponeButton_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdateNotificationToast_Subtitle() As String
            Get
                Return ResourceManager.GetString("UpdateNotificationToast_Subtitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdateNotificationToast_Title() As String
            Get
                Return ResourceManager.GetString("UpdateNotificationToast_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdateNotificationToast_UpdateButton_Content() As String
            Get
                Return ResourceManager.GetString("UpdateNotificationToast_UpdateButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdateNotificationToast_UpdateButton_Description() As String
            Get
                Return ResourceManager.GetString("UpdateNotificationToast_UpdateButton_Description", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsageStatisticsDialogWindow_Acknowledgements() As String
            Get
                Return ResourceManager.GetString("UsageStatisticsDialogWindow_Acknowledgements", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsageStatisticsDialogWindow_Advantages_1() As String
            Get
                Return ResourceManager.GetString("UsageStatisticsDialogWindow_Advantages_1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsageStatisticsDialogWindow_Advantages_2() As String
            Get
                Return ResourceManager.GetString("UsageStatisticsDialogWindow_Advantages_2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsageStatisticsDialogWindow_Advantages_3() As String
            Get
                Return ResourceManager.GetString("UsageStatisticsDialogWindow_Advantages_3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsageStatisticsDialogWindow_Body() As String
            Get
                Return ResourceManager.GetString("UsageStatisticsDialogWindow_Body", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsageStatisticsDialogWindow_Header() As String
            Get
                Return ResourceManager.GetString("UsageStatisticsDialogWindow_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsageStatisticsDialogWindow_OptInButton_Content() As String
            Get
                Return ResourceManager.GetString("UsageStatisticsDialogWindow_OptInButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsageStatisticsDialogWindow_PrivacyStatement_Content() As String
            Get
                Return ResourceManager.GetString("UsageStatisticsDialogWindow_PrivacyStatement_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsageStatisticsDialogWindow_PrivacyStatement_Prefix() As String
            Get
                Return ResourceManager.GetString("UsageStatisticsDialogWindow_PrivacyStatement_Prefix", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsageStatisticsDialogWindow_PrivacyStatement_Tooltip() As String
            Get
                Return ResourceManager.GetString("UsageStatisticsDialogWindow_PrivacyStatement_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsageStatisticsDialogWindow_SubmitButton_Content() As String
            Get
                Return ResourceManager.GetString("UsageStatisticsDialogWindow_SubmitButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveDownloadProgressDialogWindow_CancelButton_Content() As String
            Get
                Return ResourceManager.GetString("WaveDownloadProgressDialogWindow_CancelButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveView_BandwidthFilter_Tooltip() As String
            Get
                Return ResourceManager.GetString("WaveView_BandwidthFilter_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveView_DownloadButton_Content() As String
            Get
                Return ResourceManager.GetString("WaveView_DownloadButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveView_EmptyWarning() As String
            Get
                Return ResourceManager.GetString("WaveView_EmptyWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveView_PreviewHint() As String
            Get
                Return ResourceManager.GetString("WaveView_PreviewHint", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveView_RegionOfInterest_CopyButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("WaveView_RegionOfInterest_CopyButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveView_RegionOfInterest_Title() As String
            Get
                Return ResourceManager.GetString("WaveView_RegionOfInterest_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveView_ViewPortLegend_RangeTo() As String
            Get
                Return ResourceManager.GetString("WaveView_ViewPortLegend_RangeTo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveView_ViewPortLegend_Title() As String
            Get
                Return ResourceManager.GetString("WaveView_ViewPortLegend_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WelcomeScreenFlyout_NextButton_Content() As String
            Get
                Return ResourceManager.GetString("WelcomeScreenFlyout_NextButton_Content", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
