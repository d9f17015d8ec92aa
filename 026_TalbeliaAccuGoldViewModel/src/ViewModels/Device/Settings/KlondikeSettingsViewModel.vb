' Builds the device settings menu from the latest list of Yukon settings: each setting becomes a
' ToggleSettingsEntry with one toggle button per case, and pressing a button first updates the
' group and then requests the change through the messenger. The list starts as StandardSettings
' and is replaced by each YukonSettingsChangedMessage, while a language change rebuilds from the
' same list so labels are resolved again. State messages decide whether entries are enabled, and
' an extra entry for automatic full-resolution wave download, backed by the application settings,
' is always appended.
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Settings
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels.Device.Settings
Public Class KlondikeSettingsViewModel
    Inherits SettingsMenuViewModelBase

    Private Shared ReadOnly _log As New Obdedex.LogWrapper.Logger(GetType(KlondikeSettingsViewModel).FullName)

    Private ReadOnly _appSettings As SettingsWrapper
    ''' <summary>
    ''' Button actions of the current entries; cleared at the start of each conversion and refilled
    ''' by BuildButton.
    ''' </summary>
    Private ReadOnly _commands As List(Of Action)
    Private _settings As ReadOnlySettingsCollection
    ''' <summary>
    ''' Nothing until the first state message; read when buttons are built so a rebuild keeps the
    ''' current availability.
    ''' </summary>
    Private _lastState As Astatine.Yukon.YukonState
    ''' <summary>
    ''' Last device setting list received, kept so a display language change can rebuild the labels
    ''' without a new device message.
    ''' </summary>
    Private _lastUpdatedKlondikeSettingsForRebuild As List(Of Astatine.Yukon.YukonSetting)

    Public Overrides ReadOnly Property DeviceName As String
        Get
            Return My.Resources.DeviceSettingsResources.DeviceNuggetName
        End Get
    End Property

    Public Property Settings As ReadOnlySettingsCollection
        Get
            Return _settings
        End Get
        Private Set(value As ReadOnlySettingsCollection)
            _settings = value
            RaisePropertyChanged("Settings")
        End Set
    End Property

    Public Sub New(ByVal messenger As IMessenger, appSettings As SettingsWrapper)
        MyBase.New(messenger)

        _appSettings = appSettings
        _commands = New List(Of Action)
        ' Seeds the menu with the standard settings so it has entries before the device reports
        ' any.
        _lastUpdatedKlondikeSettingsForRebuild = Astatine.Yukon.YukonSettingsFactory.StandardSettings.ToList()

        BuildSettingsEntries()

        MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)
        MessengerInstance.Register(Of YukonSettingsChangedMessage)(Me, AddressOf OnSettingsChangedMessage)
        MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnViewLanguageChangedMessage)
    End Sub

    Private Sub OnViewLanguageChangedMessage(msg As DisplayLanguageChangedMessage)
        BuildSettingsEntries()
    End Sub

    Private Sub BuildSettingsEntries()
        ' Replaces the whole collection instead of editing entries, so the Settings change
        ' notification makes views rebind to the new buttons.
        Settings = New ReadOnlySettingsCollection(ConvertToSettings(_lastUpdatedKlondikeSettingsForRebuild))
    End Sub

    Private Function ConvertToSettings(yukonSettings As List(Of Astatine.Yukon.YukonSetting)) As List(Of SettingsEntryBase)
        Dim res As New List(Of SettingsEntryBase)

        _commands.Clear()

        For Each setting As Astatine.Yukon.YukonSetting In yukonSettings
            res.Add(ConvertToSettingsEntry(setting))
        Next

        ' Appended after the device settings and built from the stored application flag, so its
        ' selected case follows IsAutoWaveDownloadEnabled rather than the device list.
        Dim fullResolutionWaveAutoDownloadSettings = Astatine.Yukon.YukonSettingsFactory.GetFullResolutionWaveAutoDownloadEnabledSetting(_appSettings.IsAutoWaveDownloadEnabled)
        res.Add(ConvertToSettingsEntry(fullResolutionWaveAutoDownloadSettings))

        Return res
    End Function

    Private Function ConvertToSettingsEntry(setting As Astatine.Yukon.YukonSetting) As SettingsEntryBase
        Dim group As New SettingsGroupId(setting.Identifier)
        Dim buttonGroup As New ToggleButtonGroup(Of SettingCase)

        For Each value As ValueBase In setting.Cases
            ' A case's button starts checked when it matches the selected case, and its
            ' availability comes from the last known state.
            Dim isSelected As Boolean = IsSelectedValue(setting.SelectedCase, value)
            Dim caseEntry As New SettingCase(value, value.Data.ToString, GetLabelResource(value), isSelected, CanChangeSettings(_lastState))
            buttonGroup.Add(caseEntry, BuildButton(buttonGroup, caseEntry, setting.Identifier, value))
        Next

        Return New ToggleSettingsEntry(group, buttonGroup)
    End Function

    ''' <summary>
    ''' Returns False when nothing is selected; otherwise it compares the Data references with Is,
    ''' so only the very same object counts as selected.
    ''' </summary>
    Private Shared Function IsSelectedValue(selected As ValueBase, item As ValueBase) As Boolean
        If selected Is Nothing Then
            Return False
        End If

        Return selected.Data Is item.Data
    End Function

    Private Function BuildButton(buttonGroup As ToggleButtonGroup(Of SettingCase), caseEntry As SettingCase, settingIdentifier As ItemType, settingValue As ValueBase) As ToggleButtonUICommand
        ' Toggles first so the pressed case becomes the only checked one, then sends the request
        ' without waiting for the device.
        Dim command As New Action(Sub()
                                      buttonGroup.Toggle(caseEntry)
                                      OnSetSetting(settingIdentifier, settingValue)
                                  End Sub)

        Dim button As New ToggleButtonUICommand(
            New RelayCommand(command),
            caseEntry.LabelResource.LabelShort,
            caseEntry.LabelResource.LabelLong,
            caseEntry.IsAvailable,
            caseEntry.IsSet)

        _commands.Add(command)

        Return button
    End Function

    ''' <summary>
    ''' Every press ends in a RequestSetSettingsMessage, the auto-download entry included, after any
    ''' toast and application setting update.
    ''' </summary>
    Private Sub OnSetSetting(ByVal setting As ItemType, ByVal value As ValueBase)
        _log.Log(LogLevel.Trace, "Set Setting {0} to {1}", setting.LabelResource.Label, value.Data.ToString)

        If IsPrePulseDetectionSettingEnabled(setting, value) Then
            ShowWarningMessage(My.Resources.ViewModelResources.Toast_PrePulseModeOn_Title)
        End If

        If IsFullResolutionWaveAutoDownloadSetting(setting) Then
            ' The value must be a ValueOfBoolean here; CType throws InvalidCastException
            ' otherwise.
            Dim isAutoWaveDownloadEnabled As Boolean = CType(value, ValueOfBoolean).Data
            _log.Log(LogLevel.Info, "Auto wave download enabled setting changed to {0}", isAutoWaveDownloadEnabled)
            _appSettings.IsAutoWaveDownloadEnabled = isAutoWaveDownloadEnabled
        End If

        MessengerInstance.Send(Of RequestSetSettingsMessage)(New RequestSetSettingsMessage(setting, value))
    End Sub

    Private Function IsPrePulseDetectionSettingEnabled(setting As ItemType, value As ValueBase) As Boolean
        ' True only for the pre-pulse item instance with a boolean value of True; turning the mode
        ' off shows no toast.
        Return setting Is Devices.AccuGold.Definitions.ItemTypes.PrePulseDetectionEnabled AndAlso TypeOf value Is ValueOfBoolean AndAlso CType(value, ValueOfBoolean).Data
    End Function

    Private Shared Function IsFullResolutionWaveAutoDownloadSetting(setting As Object) As Boolean
        Return setting Is Devices.AccuGold.Definitions.ItemTypes.FullResolutionWaveAutoDownloadEnabled
    End Function

    ''' <summary>
    ''' Picks a label by value type: sensor types carry their own label, booleans map to translated
    ''' Enabled or Disabled texts, doubles with a unit become number plus symbol, anything else
    ''' shows its raw Data text.
    ''' </summary>
    Private Shared Function GetLabelResource(value As ValueBase) As LabelResource
        If TypeOf value Is ValueOfSensorType Then
            Return CType(value, ValueOfSensorType).Data.LabelResource

        ElseIf TypeOf value Is ValueOfBoolean Then
            Dim tempValue = CType(value, ValueOfBoolean)
            ' A new manager per call, so the fixed key tempId never collides with another label.
            Dim manager = New FixedLabelResourceManager()

            If tempValue.Data Then
                manager.AddOrSetLabel("tempId", My.Resources.KlondikeResources.KlondikeSettings_OptionEnabled)
            Else
                manager.AddOrSetLabel("tempId", My.Resources.KlondikeResources.KlondikeSettings_OptionDisabled)
            End If

            Return manager.LabelResource("tempId")

        ElseIf TypeOf value Is ValueWithPrecisionAndUnit(Of Double) Then
            Dim manager = New FixedLabelResourceManager()
            ' For Data 2.5 and a unit symbol of s the label text is 2.5s, with no space, and the
            ' number follows the current culture's ToString.
            Dim tempValue = CType(value, ValueWithPrecisionAndUnit(Of Double))

            ' Format the value with its unit (no need to translate the unit, it is universal)
            manager.AddOrSetLabel("tempId", tempValue.Data.ToString & tempValue.Unit.Symbol)

            Return manager.LabelResource("tempId")

        Else
            ' Fallback solution
            Dim manager = New FixedLabelResourceManager()
            manager.AddOrSetLabel("tempId", value.Data.ToString)  ' untranslated, then better to contain the value alone
            Return manager.LabelResource("tempId")
        End If
    End Function

    Private Sub OnStateChangedMessage(msg As YukonStateChangedMessage)
        If msg Is Nothing Then
            _log.Log(LogLevel.Warning, "Received invalid YukonStateChangedMessage")
            Return
        End If

        ' Enablement is computed from the new state before that state is stored, then pushed to
        ' every existing entry; buttons built later read _lastState instead.
        Dim isEnabled = CanChangeSettings(msg.Content)
        _lastState = msg.Content

        For Each settingEntry As SettingsEntryBase In _settings
            settingEntry.IsEnabled = isEnabled
        Next

    End Sub

    Private Shared Function CanChangeSettings(ByVal state As Astatine.Yukon.YukonState) As Boolean
        ' Maps the state through the default Klondike UI state map; only the CanChangeSettings
        ' menu state lets buttons be used.
        Return KlondikeUiStateMapFactory.Default(state).SettingsMenuState = SettingsMenuState.CanChangeSettings
    End Function

    Private Sub OnSettingsChangedMessage(ByVal msg As YukonSettingsChangedMessage)
        _log.Log(LogLevel.Trace, "Enter")

        If msg Is Nothing Then
            _log.Log(LogLevel.Warning, "Received invalid YukonSettingsChangedMessage")
            Return
        End If

        _lastUpdatedKlondikeSettingsForRebuild = msg.Content
        BuildSettingsEntries()

    End Sub


    ''' <summary>
    ''' Nothing extra is needed when the menu opens, since entries are kept current by messages.
    ''' </summary>
    Protected Overrides Sub OnMenuIsShown()
    End Sub


    Public Overrides Sub Cleanup()
        ' Removes the three registrations made in the constructor before base cleanup.
        MessengerInstance.Unregister(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)
        MessengerInstance.Unregister(Of YukonSettingsChangedMessage)(Me, AddressOf OnSettingsChangedMessage)
        MessengerInstance.Unregister(Of DisplayLanguageChangedMessage)(Me, AddressOf OnViewLanguageChangedMessage)
        MyBase.Cleanup()
    End Sub

End Class
End Namespace
