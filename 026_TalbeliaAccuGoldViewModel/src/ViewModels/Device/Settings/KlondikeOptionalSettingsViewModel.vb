' Keeps the optional device settings panel in step with messages from the device layer and sends
' the user's changes back as messages. Each incoming message stores its payload in a last-known
' field (settings, calibrations, state, mode, connection, multi-sensor flag). The handler then
' either rebuilds every entry through UpdateAllSettings or only re-raises the visibility
' properties. Entries are rebuilt from the stored lists by SettingsEntryConverter and
' CalibrationSettingEntryConverter, so they are replaced rather than edited in place. The two
' apply commands compare the user's selection with the stored values and send a message only when
' something differs.
Imports System.IO.Abstractions
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.Device.Settings

    ''' <summary>
    ''' Optional settings is visible only when the device is not AutoAG. In this case , all 3 lists of the settings are contained under 1  tab.
    ''' </summary>
    Public Class KlondikeOptionalSettingsViewModel
        Inherits SettingsMenuViewModelBase

        Private ReadOnly _toggleVisibilityCommand As New RelayCommand(AddressOf OnShowDeviceSettingsMenu)
        ''' <summary>
        ''' Seeded with the factory defaults so the constructor's UpdateAllSettings has entries to
        ''' build before any device message arrives; OnSettingsChangedMessage replaces it wholesale.
        ''' </summary>
        Private _lastUpdatedSettings As New List(Of YukonSetting)(YukonSettingsFactory.StandardSettingsMenuEntries)
        ''' <summary>
        ''' Seeded the same way so the calibration combo box can be built at construction; later
        ''' replaced by a copy in OnCalibrationsChangedMessage.
        ''' </summary>
        Private _lastUpdatedCalibrations As New List(Of YukonCalibration)(YukonSettingsFactory.StandardCalibrationsMenuEntries)
        ''' <summary>
        ''' Null until a calibrations message sets it; OnApplyCalibrationSetting compares its Id
        ''' with the user's choice to skip sending an unchanged selection.
        ''' </summary>
        Private _lastUpdatedSelectedCalibration As YukonCalibration
        ''' <summary>
        ''' Starts disconnected, so availability is derived from that state until a state message
        ''' arrives.
        ''' </summary>
        Private _lastState As YukonState = YukonState.Disconnected
        Private _endDelaySettingsEntry As ComboBoxSettingsEntry
        Private _agmsCalibrationSettingsEntry As ComboBoxSettingsEntry
        Private _extraAlSettingsEntry As SwitchSettingsEntry
        Private _noPaddleSettingsEntry As SwitchSettingsEntry
        ''' <summary>
        ''' Starts at the auto mode value, so at construction the calibration entry is enabled and
        ''' no profile is looked up.
        ''' </summary>
        Private _currentMeasurementMode As ValueBase = YukonSettingsFactory.StandardMeasurementModeAutoValue
        ''' <summary>
        ''' Set from device info and cleared when the connection goes offline; it is one of the
        ''' conditions for showing the calibration selector.
        ''' </summary>
        Private _isMultiSensorPresent As Boolean
        Private ReadOnly _fileSystem As IFileSystem
        Private _ApplySettingsCommand As New RelayCommand(AddressOf OnApplySettings)
        Private _ApplyCalibrationSettingCommand As New RelayCommand(AddressOf OnApplyCalibrationSetting)

        ''' <inheritdoc />
        Public Overrides ReadOnly Property DeviceName As String
            Get
                Return "Optional"
            End Get
        End Property

        ''' <inheritdoc />
        Public Overrides ReadOnly Property ToggleVisibilityCommand As RelayCommand
            Get
                Return _toggleVisibilityCommand
            End Get
        End Property

        Public ReadOnly Property ApplySettingsCommand As RelayCommand
            Get
                Return _ApplySettingsCommand
            End Get
        End Property
        Public ReadOnly Property ApplyCalibrationSettingCommand As RelayCommand
            Get
                Return _ApplyCalibrationSettingCommand
            End Get
        End Property

        Public Property EndDelaySettingsEntry As ComboBoxSettingsEntry
            Get
                Return _endDelaySettingsEntry
            End Get
            Set(value As ComboBoxSettingsEntry)
                _endDelaySettingsEntry = value
                RaisePropertyChanged()
            End Set
        End Property

        Public Property AgmsCalibrationSettingsEntry As ComboBoxSettingsEntry
            Get
                Return _agmsCalibrationSettingsEntry
            End Get
            Set(value As ComboBoxSettingsEntry)
                _agmsCalibrationSettingsEntry = value
                RaisePropertyChanged()
            End Set
        End Property

        Public Property ExtraAlSettingsEntry As SwitchSettingsEntry
            Get
                Return _extraAlSettingsEntry
            End Get
            Set(value As SwitchSettingsEntry)
                _extraAlSettingsEntry = value
                RaisePropertyChanged()
            End Set
        End Property
        Public Property NoPaddleSettingsEntry As SwitchSettingsEntry
            Get
                Return _noPaddleSettingsEntry
            End Get
            Set(value As SwitchSettingsEntry)
                _noPaddleSettingsEntry = value
                RaisePropertyChanged()
            End Set
        End Property

        ''' <summary>
        ''' Returns true when settings can be changed
        ''' </summary>
        ''' <value>true when all settings are visible, false when just the device settings are visible</value>
        Public ReadOnly Property AreSettingsEnabled As Boolean
            Get
                ' Uses this class's CanChangeSettings, which reads the calibrations combo box
                ' state rather than the settings menu state.
                Return CanChangeSettings(_lastState)
            End Get
        End Property

        Public ReadOnly Property IsCalibrationSettingVisible As Boolean 'kan to ukázat jen když je multisenzor a sonda není autoag
            Get
                ' Visible only while not offline, with a multi-sensor present, and in auto or
                ' manual mode; a null mode hides it. Example: connected, multi-sensor present and
                ' manual mode gives True, while the same situation in library profile mode gives
                ' False.
                Return _currentConnectionState <> ConnectionStatus.Offline AndAlso _isMultiSensorPresent AndAlso _currentMeasurementMode IsNot Nothing AndAlso (_currentMeasurementMode.Equals(YukonSettingsFactory.StandardMeasurementModeAutoValue) OrElse _currentMeasurementMode.Equals(YukonSettingsFactory.StandardMeasurementModeManualValue))
            End Get
        End Property

        Public ReadOnly Property IsProfileCalibrationVisible As Boolean 'kan to ukázat jen když profile není null
            Get
                ' Needs a non-empty profile label and a library or custom profile mode;
                ' UpdateActiveProfile clears the label in the other modes.
                Return Not String.IsNullOrEmpty(ActiveProfileCalibration) AndAlso _currentMeasurementMode IsNot Nothing AndAlso (_currentMeasurementMode.Equals(YukonSettingsFactory.StandardMeasurementModeLibraryProfileValue) OrElse _currentMeasurementMode.Equals(YukonSettingsFactory.StandardMeasurementModeCustomProfileValue))
            End Get
        End Property

        Public ReadOnly Property IsNoCalibrationVisible As Boolean
            Get
                ' True when neither calibration view applies, for example when offline in auto
                ' mode.
                Return Not IsCalibrationSettingVisible AndAlso Not IsProfileCalibrationVisible
            End Get
        End Property
        Private _activeProfileCalibration As String
        Public Property ActiveProfileCalibration As String
            Get
                Return _activeProfileCalibration
            End Get
            Set
                _activeProfileCalibration = Value
                RaisePropertyChanged()
            End Set
        End Property
        Public Sub New(messenger As IMessenger, fileSystem As IFileSystem)
            MyBase.New(messenger)
            ' Assigned before UpdateAllSettings because UpdateActiveProfile may load the profile
            ' tree through it.
            _fileSystem = fileSystem
            ' Builds the entries from the seeded defaults before registering, so the bindings have
            ' values even before any message arrives.
            UpdateAllSettings()

            ' Each registration pairs one message type with the handler that stores its content.
            MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)
            MessengerInstance.Register(Of YukonSettingsChangedMessage)(Me, AddressOf OnSettingsChangedMessage)
            MessengerInstance.Register(Of YukonCalibrationsChangedMessage)(Me, AddressOf OnCalibrationsChangedMessage)
            MessengerInstance.Register(Of NotifyMeasurementModeChangedMessage)(Me, AddressOf OnMeasurementModeChanged)
            MessengerInstance.Register(Of YukonDeviceInfoChangedMessage)(Me, AddressOf OnYukonDeviceInfoChangedMessage)
            MessengerInstance.Register(Of DeviceConnectionStateChangedMessage)(Me, AddressOf OnDeviceConnectionChangedMessage)
            MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, AddressOf OnDisplayLanguageChangedMessage)

        End Sub

        Private Sub OnApplyCalibrationSetting()
            If _currentMeasurementMode Is Nothing Then
                Return
            End If

            'Updated setting should be applied
            If AgmsCalibrationSettingsEntry.SelectedEntry.CaseId = _lastUpdatedSelectedCalibration?.Id Then Return
            ' Builds a one-item list that pairs the calibration group's item type with the
            ' selected case's value, the same shape OnApplySettings sends. Example: the last known
            ' Id is A and the user picks B, so one pair holding B's value is sent; picking A again
            ' returns early above.
            Dim newSetting = New List(Of ValueTuple(Of ItemType, ValueBase)) From {
                New ValueTuple(Of ItemType, ValueBase)(AgmsCalibrationSettingsEntry.GroupId.Identifier, AgmsCalibrationSettingsEntry.SelectedEntry.Value)
            }
            ' Modes are compared by reference here, so only the shared factory instances match.
            ' Manual mode sends a set-manual message, auto mode sends an update-optional message,
            ' and any other mode sends nothing.
            If _currentMeasurementMode Is YukonSettingsFactory.StandardMeasurementModeManualValue Then
                MessengerInstance.Send(New SetManualSettingsAndStartMeasuringMessage(newSetting))
            Else
                'since a new setting is applied, measuring has to  be stopped
                If _currentMeasurementMode Is YukonSettingsFactory.StandardMeasurementModeAutoValue Then
                    MessengerInstance.Send(New UpdateOptionalDeviceSettingsAndStartMeasuringMessage(newSetting))
                End If
            End If
        End Sub

        Private Shared ReadOnly _log As New Logger(GetType(KlondikeOptionalSettingsViewModel).FullName)
        Private Sub OnShowDeviceSettingsMenu()
            ' Only shows the panel; the entries are not refreshed here.
            IsVisible = True
        End Sub

        Private Sub OnApplySettings()
            ' Collects the current values of the three optional entries; each entry must already
            ' exist, and UpdateAllSettings builds them from the seeded defaults.
            Dim newSettings = New List(Of ValueTuple(Of ItemType, ValueBase)) From {
                New ValueTuple(Of ItemType, ValueBase)(EndDelaySettingsEntry.GroupId.Identifier, EndDelaySettingsEntry.SelectedEntry.Value),
                New ValueTuple(Of ItemType, ValueBase)(ExtraAlSettingsEntry.GroupId.Identifier, ExtraAlSettingsEntry.SelectedEntry.Value),
                New ValueTuple(Of ItemType, ValueBase)(NoPaddleSettingsEntry.GroupId.Identifier, NoPaddleSettingsEntry.SelectedEntry.Value)
            }
            ' Sends only when at least one value differs from the last known settings, so applying
            ' with no change produces no message.
            If AreSettingsSame(newSettings) = False Then
                Dim updateSettingsMessage = New UpdateOptionalDeviceSettingsAndStartMeasuringMessage(newSettings)
                MessengerInstance.Send(updateSettingsMessage)
            End If
        End Sub
        Private Sub OnMeasurementModeChanged(message As NotifyMeasurementModeChangedMessage)
            ' The mode drives the profile label, the calibration entry's enablement and the
            ' visibility flags, so every entry is rebuilt.
            _currentMeasurementMode = message.Content
            UpdateAllSettings()
        End Sub
        Private _currentConnectionState As ConnectionStatus
        Private Sub OnDeviceConnectionChangedMessage(message As DeviceConnectionStateChangedMessage)
            _currentConnectionState = message.Content
            ' Going offline clears the multi-sensor flag, so after reconnecting the calibration
            ' selector stays hidden until a new device info message reports the sensor.
            If _currentConnectionState = ConnectionStatus.Offline Then _isMultiSensorPresent = False
            ' Only visibility depends on the connection state, so the entries are not rebuilt.
            UpdateVisibility()
        End Sub
        ''' <summary>
        ''' Compares provided settings with the last updated setting, so unnecessary messages won't appear.
        ''' </summary>
        ''' <param name="newSettings">settings that should be checked</param>
        ''' <returns>true when the same, false when different</returns>
        Private Function AreSettingsSame(newSettings As List(Of ValueTuple(Of ItemType, ValueBase))) As Boolean
            ' Each new pair is looked up by item type in the last known list, and a missing
            ' setting or a differing selected case counts as a change. Example: if the end delay
            ' is unchanged but extra Al goes from off to on, the function returns False at the
            ' second pair. An empty list returns True.
            For Each setting In newSettings
                Dim oldSetting = ExtractYukonSetting(setting.Item1)
                If oldSetting Is Nothing Then Return False
                If oldSetting.SelectedCase.IsEqual(setting.Item2) = False Then Return False
            Next
            Return True
        End Function

        Protected Overrides Sub OnMenuIsShown()
        End Sub
        Friend Sub OnSettingsChangedMessage(msg As YukonSettingsChangedMessage)
            If msg Is Nothing OrElse msg.Content Is Nothing Then
                _log.Log(LogLevel.Error, "Received invalid YukonSettingsChangedMessage")
                Return
            End If

            ' Keeps the message's own list rather than a copy, then rebuilds every entry from it.
            _lastUpdatedSettings = msg.Content
            UpdateAllSettings()
        End Sub
        Friend Sub OnCalibrationsChangedMessage(msg As YukonCalibrationsChangedMessage)
            If msg Is Nothing OrElse msg.Calibrations Is Nothing Then
                _log.Log(LogLevel.Error, "Received invalid YukonCalibrationsChangedMessage")
                Return
            End If

            ' ToList takes a copy of the sequence; the selected calibration may be null, in which
            ' case the converter selects the first calibration.
            _lastUpdatedCalibrations = msg.Calibrations.ToList()
            _lastUpdatedSelectedCalibration = msg.SelectedCalibration

            UpdateAllSettings()
        End Sub
        Private Sub OnYukonDeviceInfoChangedMessage(message As YukonDeviceInfoChangedMessage)
            If message Is Nothing OrElse message.Content Is Nothing OrElse message.Content.Infos Is Nothing Then
                _log.Log(LogLevel.Error, "Received invalid YukonDeviceInfoChangedMessage")
                Return
            End If

            ' The sensor counts as present when the device info holds any SensorIsPresent item for
            ' the multi-sensor.
            _isMultiSensorPresent = message.Content.Infos.Items(ItemTypes.SensorIsPresent, Sensors.Multi).Any()
            UpdateVisibility()
        End Sub
        Private Sub UpdateCalibrationSetting()
            ' Each call replaces the entry with a new one, so an unapplied user selection is lost
            ' whenever a settings, calibrations or mode message arrives.
            AgmsCalibrationSettingsEntry = CalibrationSettingEntryConverter.Convert(_lastUpdatedCalibrations, _lastUpdatedSelectedCalibration, CanChangeSettings(_lastState))
            ' Enabled only in manual or auto mode, the same modes in which
            ' OnApplyCalibrationSetting sends a message.
            AgmsCalibrationSettingsEntry.IsEnabled = _currentMeasurementMode IsNot Nothing AndAlso (_currentMeasurementMode.Equals(YukonSettingsFactory.StandardMeasurementModeManualValue) OrElse _currentMeasurementMode.Equals(YukonSettingsFactory.StandardMeasurementModeAutoValue))
        End Sub
        Private Sub UpdateAllSettings()
            ' Runs first so ActiveProfileCalibration is current before UpdateVisibility raises the
            ' profile visibility flag at the end.
            UpdateActiveProfile() 'u optional settings se musí aktuzalizovat vždy kalibrace profilu. i pokud se změnilo nastavení kalibrace, změní se aj profil
            UpdateSettingsEntry(EndDelaySettingsEntry, ItemTypes.EndOfExposureDelay)
            ' Must follow the end delay rebuild because it sets IsEnabled on the freshly created
            ' entry; run earlier, the rebuild would discard that flag.
            UpdateIsEndDelaySettingsEnabled()
            UpdateSettingsEntry(ExtraAlSettingsEntry, ItemTypes.ExtraAl)
            UpdateSettingsEntry(NoPaddleSettingsEntry, ItemTypes.NoPaddle)
            UpdateCalibrationSetting()
            ' Runs last because the visibility flags read the mode and the profile label set
            ' above.
            UpdateVisibility()
        End Sub

        ''' <summary>
        ''' VB passes a property ByRef by copying it into a temporary and writing the temporary back
        ''' through the setter, so a rebuilt entry raises PropertyChanged. When the setting is
        ''' absent, the old entry is kept.
        ''' </summary>
        Private Sub UpdateSettingsEntry(ByRef entry As SettingsEntryBase, settingType As ItemType)
            Dim setting = ExtractYukonSetting(settingType)
            If setting IsNot Nothing Then
                entry = SettingsEntryConverter.Convert(setting, CanChangeSettings(_lastState))
            End If
        End Sub

        Private Sub UpdateIsEndDelaySettingsEnabled()
            Dim canSetFlag = GetCanSetEndDelayFlag()
            ' Disabled unless the last settings contain a CanSetEndOfExposureDelay flag that
            ' converts to True.
            EndDelaySettingsEntry.IsEnabled = canSetFlag
        End Sub
        ''' <summary>
        ''' updates profile to the last known value. displayed value can be null whenprofile is null
        ''' </summary>
        Private Sub UpdateActiveProfile()
            ' Identifiers are compared by reference, as in ExtractYukonSetting.
            Dim profileId = _lastUpdatedSettings.FirstOrDefault(Function(x) x.Identifier Is ItemTypes.LibraryProfileId)

            ' A missing profile id, a null mode, or manual or auto mode clears the label, which
            ' hides the profile calibration view.
            If profileId Is Nothing OrElse Me._currentMeasurementMode Is Nothing OrElse Me._currentMeasurementMode.Equals(YukonSettingsFactory.StandardMeasurementModeManualValue) OrElse Me._currentMeasurementMode.Equals(YukonSettingsFactory.StandardMeasurementModeAutoValue) Then
                ActiveProfileCalibration = String.Empty
                Return
            End If

            Dim id = profileId.SelectedCase.Data.ToString()
            Dim provider = New ProfileTreeProvider
            ' Reloads the whole profile tree from the file system on every rebuild; an unknown id
            ' leaves the label null, which also hides the view.
            Dim profile = provider.GetProfileById(id, provider.LoadTree(_fileSystem))
            ActiveProfileCalibration = profile?.Label

        End Sub
        Private Sub UpdateVisibility()
            RaisePropertyChanged(NameOf(IsCalibrationSettingVisible))
            RaisePropertyChanged(NameOf(IsProfileCalibrationVisible))
            RaisePropertyChanged(NameOf(IsNoCalibrationVisible))
        End Sub
        Private Function GetCanSetEndDelayFlag() As Boolean
            Dim canSetDelayInfo = ExtractYukonSetting(ItemTypes.CanSetEndOfExposureDelay)
            If canSetDelayInfo Is Nothing Then Return False

            ' CBool converts the raw Data object, so the flag's case data must be convertible to
            ' Boolean.
            Return CBool(canSetDelayInfo.SelectedCase.Data)
        End Function
        Private Function ExtractYukonSetting(type As ItemType) As YukonSetting
            ' Returns the first setting whose Identifier is the same ItemType instance, or Nothing
            ' when the last list has none.
            Return _lastUpdatedSettings.FirstOrDefault(Function(x) x.Identifier Is type)
        End Function
        Friend Sub OnStateChangedMessage(msg As YukonStateChangedMessage)
            _lastState = msg.Content
            ' Only AreSettingsEnabled is re-raised; the entries keep the availability they were
            ' built with until the next full rebuild.
            RaisePropertyChanged(NameOf(AreSettingsEnabled))
        End Sub
        Private Shared Function CanChangeSettings(state As YukonState) As Boolean
            ' Availability of every entry in this panel follows the calibrations combo box state
            ' that the UI state map assigns to the device state.
            Return KlondikeUiStateMapFactory.Default(state).CalibrationsComboboxState = CalibrationsComboboxState.CanChangeCalibration
        End Function

        Private Sub OnDisplayLanguageChangedMessage(message As DisplayLanguageChangedMessage)
            ' Re-raising this one property makes its bindings read the entry and its labels again.
            RaisePropertyChanged(NameOf(EndDelaySettingsEntry)) 'to reload all texts
        End Sub

    End Class

End Namespace
