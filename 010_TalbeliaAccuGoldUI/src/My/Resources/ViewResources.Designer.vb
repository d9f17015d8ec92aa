Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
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

        Public Shared ReadOnly Property AboutDialogWindow_SendFeedbackButton_Content() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_SendFeedbackButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AboutDialogWindow_SendFeedbackButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindow_SendFeedbackButton_Tooltip", resourceCulture)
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
                Return ResourceManager.GetString("ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_OpenRegistrationLinkButton_C" &
                        "ontent", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_OpenRegistrationLinkButton_Description() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_OpenRegistrationLinkButton_D" &
                        "escription", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_OpenRegistrationLinkButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("ActivationWizardDialogWindow_RegisterStep_OfflineRegistration_OpenRegistrationLinkButton_T" &
                        "ooltip", resourceCulture)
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

        Public Shared ReadOnly Property AdditionalView_CopyButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("AdditionalView_CopyButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnEditorDialogWindow_ActiveColumns_Title() As String
            Get
                Return ResourceManager.GetString("ColumnEditorDialogWindow_ActiveColumns_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnEditorDialogWindow_AddSelectedColumnButton_Content() As String
            Get
                Return ResourceManager.GetString("ColumnEditorDialogWindow_AddSelectedColumnButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnEditorDialogWindow_AddSelectedColumnButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("ColumnEditorDialogWindow_AddSelectedColumnButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnEditorDialogWindow_AvailableColumns_Title() As String
            Get
                Return ResourceManager.GetString("ColumnEditorDialogWindow_AvailableColumns_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnEditorDialogWindow_CancelButton_Content() As String
            Get
                Return ResourceManager.GetString("ColumnEditorDialogWindow_CancelButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnEditorDialogWindow_Header() As String
            Get
                Return ResourceManager.GetString("ColumnEditorDialogWindow_Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnEditorDialogWindow_MoveSelectedColumnDownButton_Content() As String
            Get
                Return ResourceManager.GetString("ColumnEditorDialogWindow_MoveSelectedColumnDownButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnEditorDialogWindow_MoveSelectedColumnDownButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("ColumnEditorDialogWindow_MoveSelectedColumnDownButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnEditorDialogWindow_MoveSelectedColumnUpButton_Content() As String
            Get
                Return ResourceManager.GetString("ColumnEditorDialogWindow_MoveSelectedColumnUpButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnEditorDialogWindow_MoveSelectedColumnUpButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("ColumnEditorDialogWindow_MoveSelectedColumnUpButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnEditorDialogWindow_RemoveSelectedColumnButton_Content() As String
            Get
                Return ResourceManager.GetString("ColumnEditorDialogWindow_RemoveSelectedColumnButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnEditorDialogWindow_RemoveSelectedColumnButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("ColumnEditorDialogWindow_RemoveSelectedColumnButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnEditorDialogWindow_SubmitButton_Content() As String
            Get
                Return ResourceManager.GetString("ColumnEditorDialogWindow_SubmitButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ColumnEditorDialogWindow_Title() As String
            Get
                Return ResourceManager.GetString("ColumnEditorDialogWindow_Title", resourceCulture)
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

        Public Shared ReadOnly Property CompanionView_PreviewWave_Nugget_Title() As String
            Get
                Return ResourceManager.GetString("CompanionView_PreviewWave_Nugget_Title", resourceCulture)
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

        Public Shared ReadOnly Property MainMenu_Help_CloseAppButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_CloseAppButton_Content", resourceCulture)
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

        Public Shared ReadOnly Property MainMenu_Help_OpenManualButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_OpenManualButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_PrivacyStatementButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_PrivacyStatementButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_SendFeedbackButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_SendFeedbackButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_ShowUsageStatisticsButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_ShowUsageStatisticsButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Help_Title() As String
            Get
                Return ResourceManager.GetString("MainMenu_Help_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_ImportSessionButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_ImportSessionButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_LanguageSelection_Chinese_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_LanguageSelection_Chinese_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_LanguageSelection_English_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_LanguageSelection_English_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_LanguageSelection_French_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_LanguageSelection_French_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_LanguageSelection_German_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_LanguageSelection_German_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_LanguageSelection_Lithuanian_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_LanguageSelection_Lithuanian_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_LanguageSelection_Spanish_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_LanguageSelection_Spanish_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_LanguageSelection_Title() As String
            Get
                Return ResourceManager.GetString("MainMenu_LanguageSelection_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Licenses_ImportButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_Licenses_ImportButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Licenses_ShowButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_Licenses_ShowButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_Licenses_Title() As String
            Get
                Return ResourceManager.GetString("MainMenu_Licenses_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_NewSessionButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_NewSessionButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_NewSessionButton_Hotkey() As String
            Get
                Return ResourceManager.GetString("MainMenu_NewSessionButton_Hotkey", resourceCulture)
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

        Public Shared ReadOnly Property MainMenu_SaveAsSessionButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_SaveAsSessionButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_SaveSessionButton_Content() As String
            Get
                Return ResourceManager.GetString("MainMenu_SaveSessionButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MainMenu_SaveSessionButton_Hotkey() As String
            Get
                Return ResourceManager.GetString("MainMenu_SaveSessionButton_Hotkey", resourceCulture)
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

        Public Shared ReadOnly Property MainWindow_MainMenu_Title() As String
            Get
                Return ResourceManager.GetString("MainWindow_MainMenu_Title", resourceCulture)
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

        Public Shared ReadOnly Property MainWindow_UndoDeleteButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MainWindow_UndoDeleteButton_Tooltip", resourceCulture)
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

        Public Shared ReadOnly Property MainWindow_WindowCommands_SwitchLanguageButton_OptionFrench() As String
            Get
                Return ResourceManager.GetString("MainWindow_WindowCommands_SwitchLanguageButton_OptionFrench", resourceCulture)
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

        Public Shared ReadOnly Property MainWindow_WindowCommands_SwitchLanguageButton_OptionSpanish() As String
            Get
                Return ResourceManager.GetString("MainWindow_WindowCommands_SwitchLanguageButton_OptionSpanish", resourceCulture)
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

        Public Shared ReadOnly Property MeasurementView_EditMatrixLayoutButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementView_EditMatrixLayoutButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementView_OpenMatrixDialogWindowButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementView_OpenMatrixDialogWindowButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementView_OpenUnitsMenuButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementView_OpenUnitsMenuButton_Tooltip", resourceCulture)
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

        Public Shared ReadOnly Property MeasurementView_PreviewWave_Nugget_Title() As String
            Get
                Return ResourceManager.GetString("MeasurementView_PreviewWave_Nugget_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementView_PreviewWave_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementView_PreviewWave_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementView_SelectProfileButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("MeasurementView_SelectProfileButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProfileMenuFlyout_EditButton_Tooltip() As String
            Get
                Return ResourceManager.GetString("ProfileMenuFlyout_EditButton_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProfileMenuFlyout_Title() As String
            Get
                Return ResourceManager.GetString("ProfileMenuFlyout_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SessionListProfileFlyout_Title() As String
            Get
                Return ResourceManager.GetString("SessionListProfileFlyout_Title", resourceCulture)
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

        Public Shared ReadOnly Property StartScreen_ApplicationTitle() As String
            Get
                Return ResourceManager.GetString("StartScreen_ApplicationTitle", resourceCulture)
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

        Public Shared ReadOnly Property WaveDownloadProgressDialogWindow_Title() As String
            Get
                Return ResourceManager.GetString("WaveDownloadProgressDialogWindow_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveView_BandwidthFilter_Tooltip() As String
            Get
                Return ResourceManager.GetString("WaveView_BandwidthFilter_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveView_EmptyWarning() As String
            Get
                Return ResourceManager.GetString("WaveView_EmptyWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveView_Nugget_DownloadButton_Content() As String
            Get
                Return ResourceManager.GetString("WaveView_Nugget_DownloadButton_Content", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveView_Nugget_PreviewHint() As String
            Get
                Return ResourceManager.GetString("WaveView_Nugget_PreviewHint", resourceCulture)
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
