' Top-level view model for the Klondike device. It owns a set of child view models, each cleaned
' up with the parent. It turns YukonState changes into status text and start/stop recording
' availability using KlondikeUiStateMapFactory.Default, and exposes the two recording commands.
' Every input arrives as a messenger message: state changes, companion mode, the initial preset,
' try-start and try-stop requests, settings changes and measurement-mode changes. Starting a
' recording is a two-step exchange: the view model asks whether the current session is ready and
' sends RequestStartRecordingMessage only if the callback says yes. Each state change also
' broadcasts DeviceIsMeasuringMessage, and a failed settings application raises a warning toast.
Imports System.IO
Imports System.IO.Abstractions
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.Journal
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.My.Resources
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Settings
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace ViewModels.Device

    Public Class KlondikeViewModel
        Inherits ViewModelBase

        ''' <summary>
        ''' Convenience constructor that builds the default settings and optional-settings menus.
        ''' The other constructor accepts any SettingsMenuViewModelBase pair.
        ''' </summary>
        Public Sub New(messenger As IMessenger, settings As SettingsWrapper, fileSystem As IFileSystem)
            Me.New(messenger, settings,
                   New KlondikeSettingsViewModel(messenger, settings),
                   New KlondikeOptionalSettingsViewModel(messenger, fileSystem))
        End Sub

        Public Sub New(messenger As IMessenger, settings As SettingsWrapper, settingsMenu As SettingsMenuViewModelBase, optionalSettingsMenu As SettingsMenuViewModelBase)
            MyBase.New(messenger)

            _settingsViewModel = settingsMenu
            _optionalSettingsViewModel = optionalSettingsMenu
            ' These five child view models are always created here; only the two settings menus
            ' come from outside.
            _calibrationsViewModel = New KlondikeCalibrationsViewModel()
            _batteryViewModel = New KlondikeBatteryViewModel()
            _pendingSleepViewModel = New KlondikePendingSleepViewModel()
            _manualRecordingViewModel = New KlondikeManualRecordingViewModel()
            _stabilizationViewModel = New KlondikeStabilizationViewModel(messenger)

            ' Starts in custom-profile mode, so IsMeasurementModeProfile is True until a
            ' NotifyMeasurementModeChangedMessage says otherwise.
            _currentMeasurementMode = YukonSettingsFactory.StandardMeasurementModeCustomProfileValue

            ' Both commands must exist before SetUiState runs below, because SetUiState calls
            ' RaiseCanExecuteChanged on them. Their CanExecute checks read StartRecordingState and
            ' StopRecordingState, which SetUiState fills in.
            _startRecordingCommand = New TrackingRelayCommand(Sub() OnStartRecording(), Function() CanStartRecording(), "DeviceBarViewModel", "ConnectWifi")
            _stopRecordingCommand = New TrackingRelayCommand(Sub() OnStopRecording(), Function() CanStopRecording(), "DeviceBarViewModel", "DisconnectWiFi")

            ' Sets the Initializing state before any message can arrive, so the text and recording
            ' states are defined from construction on. This also sends
            ' DeviceIsMeasuringMessage(False) during construction.
            SetUiState(YukonState.Initializing)

            'Register messages
            MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnKlondikeStateChangedMessage)
            ' The initial preset arrives as a file path; only its base name is kept as
            ' ActiveProfile.
            MessengerInstance.Register(Of WindowCompanionModeChangedMessage)(Me, AddressOf OnWindowCompanionModeChangedMessage)
            MessengerInstance.Register(Of RequestSetInitialPresetMessage)(Me, AddressOf OnProfileSelected)
            ' The try messages let other parts of the UI trigger recording without holding the
            ' commands, under the same enable rules.
            MessengerInstance.Register(Of TryRequestStartRecordingMessage)(Me, AddressOf OnTryStartRecording)
            MessengerInstance.Register(Of TryRequestStopRecordingMessage)(Me, AddressOf OnTryStopRecording)
            MessengerInstance.Register(Of YukonSettingsChangedMessage)(Me, AddressOf OnYukonSettingsChangedMessage)
            MessengerInstance.Register(Of NotifyMeasurementModeChangedMessage)(Me, AddressOf OnMeasurementModeChanged)

            'Request initial WindowCompanionMode
            MessengerInstance.Send(New GetWindowCompanionModeMessage(
                                        Sub(isSnapped As Boolean)
                                            IsInCompanionMode = isSnapped
                                        End Sub))
        End Sub

        Private Sub OnMeasurementModeChanged(message As NotifyMeasurementModeChangedMessage)
            ' The content is stored as is. IsMeasurementModeProfile and IsMeasurementModeAuto
            ' compare by reference against the factory's shared values, so only those exact
            ' instances are recognized.
            _currentMeasurementMode = message.Content
            ' These properties are re-read by bindings here; the value of IsEndDelaySettingEnabled
            ' itself is only changed by settings messages.
            RaisePropertyChanged(NameOf(IsMeasurementModeProfile))
            RaisePropertyChanged(NameOf(IsMeasurementModeAuto))
            RaisePropertyChanged(NameOf(IsEndDelaySettingEnabled))
        End Sub

        Private Sub OnTryStopRecording(obj As TryRequestStopRecordingMessage)
            ' When stopping is not Enabled the request is dropped silently, with no reply to the
            ' sender.
            If CanStopRecording() Then
                OnStopRecording()
            End If
        End Sub

        Private Sub OnTryStartRecording(obj As TryRequestStartRecordingMessage)
            ' Same guard as the command. A request while start is Disabled or NotAvailable does
            ' nothing.
            If CanStartRecording() Then
                OnStartRecording()
            End If
        End Sub

        ''' <summary>
        ''' An auto-property that raises no notification itself. OnProfileSelected raises it
        ''' explicitly; assigning it from elsewhere does not update bindings.
        ''' </summary>
        Public Property ActiveProfile As String

        Private Sub OnProfileSelected(msg As RequestSetInitialPresetMessage)
            ' Keeps only the base name: "presets\Gold 18k.prf" becomes "Gold 18k".
            Me.ActiveProfile = Path.GetFileNameWithoutExtension(msg.InitialPresetPath)
            RaisePropertyChanged(NameOf(ActiveProfile))
        End Sub

        Private Sub OnStartRecording()
            ' Recording is requested only from inside the callback. If the receiver answers False,
            ' or nothing answers, no start request is sent.
            MessengerInstance.Send(Of QueryIsCurrentSessionReadyToRecord)(New QueryIsCurrentSessionReadyToRecord(
                                                                               Sub(isReadyToRecord As Boolean)
                                                                                   If isReadyToRecord Then
                                                                                       MessengerInstance.Send(Of RequestStartRecordingMessage)(New RequestStartRecordingMessage())
                                                                                   End If
                                                                               End Sub))
        End Sub

        Private Function CanStartRecording() As Boolean
            Return StartRecordingState = RecordingState.Enabled
        End Function

        Private Sub OnStopRecording()
            ' Stopping needs no readiness check and is sent directly.
            MessengerInstance.Send(New RequestStopRecordingMessage)
        End Sub

        Private Function CanStopRecording() As Boolean
            Return StopRecordingState = RecordingState.Enabled
        End Function

        Private Sub OnKlondikeStateChangedMessage(msg As YukonStateChangedMessage)
            SetUiState(msg.Content)
        End Sub

        Private Sub OnYukonSettingsChangedMessage(msg As YukonSettingsChangedMessage)
            ' End delay is enabled exactly when the settings list holds a MeasurementMode item
            ' whose selected case is a ValueOfString. A missing item, a Nothing case or another
            ' value type disables it.
            If ExtractMeasurementMode(msg.Content) Is Nothing Then
                IsEndDelaySettingEnabled = False
            Else
                IsEndDelaySettingEnabled = True
            End If
        End Sub

        Private Function ExtractMeasurementMode(settings As List(Of YukonSetting)) As ValueOfString
            ' Find returns the first match or Nothing, and the null-conditional turns a missing
            ' item into Nothing before TryCast.
            Return TryCast(settings.Find(Function(x) x.Identifier.Equals(ItemTypes.MeasurementMode))?.SelectedCase, ValueOfString)
        End Function

        ''' <summary>
        ''' Public so callers can force a state; the messenger path reaches it through
        ''' OnKlondikeStateChangedMessage. Only the text and the two recording states of the mapped
        ''' UI state are used here.
        ''' </summary>
        Public Sub SetUiState(state As YukonState)
            Dim uiState = KlondikeUiStateMapFactory.Default(state)
            StateText = uiState.StateText
            StartRecordingState = uiState.StartRecordingState
            StopRecordingState = uiState.StopRecordingState
            ' Must follow the state assignments so bound buttons re-query CanStartRecording and
            ' CanStopRecording with the new values.
            StartRecordingCommand.RaiseCanExecuteChanged()
            StopRecordingCommand.RaiseCanExecuteChanged()

            ' Sent on every call, including repeats of the same state, so listeners receive the
            ' measuring flag for each transition.
            If state = YukonState.Measuring Then
                MessengerInstance.Send(New DeviceIsMeasuringMessage(True))
            Else
                MessengerInstance.Send(New DeviceIsMeasuringMessage(False))
            End If
            ' Only this state produces a toast here; the toast stays open until the user confirms
            ' it.
            If state = YukonState.ApplyingSettingsFailed Then
                'Show Toast
                MessengerInstance.Send(New ShowToastMessage(
                    New ToastWarning(
                        ViewModelResources.Toast_ApplyingSettingsFailed_Title,
                        ViewModelResources.Toast_ApplyingSettingsFailed_Message,
                        ToastClosingMode.WithUserConfirmation())))
            End If
        End Sub

        Private Sub OnWindowCompanionModeChangedMessage(msg As WindowCompanionModeChangedMessage)
            ' Writes the field directly and raises the change even when the value is the same.
            ' InitialCompanionModeState is computed on read and is not notified here.
            _isInCompanionMode = msg.Content
            RaisePropertyChanged(NameOf(IsInCompanionMode))
        End Sub

        Public Overrides Sub Cleanup()
            MessengerInstance.Unregister(Of YukonStateChangedMessage)(Me, AddressOf OnKlondikeStateChangedMessage)
            MessengerInstance.Unregister(Of WindowCompanionModeChangedMessage)(Me, AddressOf OnWindowCompanionModeChangedMessage)
            _settingsViewModel.Cleanup()
            _optionalSettingsViewModel.Cleanup()
            _calibrationsViewModel.Cleanup()
            _batteryViewModel.Cleanup()
            _pendingSleepViewModel.Cleanup()
            _manualRecordingViewModel.Cleanup()
            _stabilizationViewModel.Cleanup()
            MyBase.Cleanup()
        End Sub

#Region "properties"

        Private ReadOnly _startRecordingCommand As RelayCommand
        Public ReadOnly Property StartRecordingCommand As RelayCommand
            Get
                Return _startRecordingCommand
            End Get
        End Property

        Private ReadOnly _stopRecordingCommand As RelayCommand
        Public ReadOnly Property StopRecordingCommand As RelayCommand
            Get
                Return _stopRecordingCommand
            End Get
        End Property

        Private ReadOnly _settingsViewModel As SettingsMenuViewModelBase
        Public ReadOnly Property DeviceSettingsViewModel As SettingsMenuViewModelBase
            Get
                Return _settingsViewModel
            End Get
        End Property

        Private ReadOnly _optionalSettingsViewModel As SettingsMenuViewModelBase
        Public ReadOnly Property DeviceOptionalSettingsViewModel As SettingsMenuViewModelBase
            Get
                Return _optionalSettingsViewModel
            End Get
        End Property

        Private ReadOnly _calibrationsViewModel As KlondikeCalibrationsViewModel
        Public ReadOnly Property DeviceCalibrationsViewModel As KlondikeCalibrationsViewModel
            Get
                Return _calibrationsViewModel
            End Get
        End Property

        Private ReadOnly _batteryViewModel As KlondikeBatteryViewModel
        Public ReadOnly Property DeviceBatteryViewModel As KlondikeBatteryViewModel
            Get
                Return _batteryViewModel
            End Get
        End Property

        Private ReadOnly _pendingSleepViewModel As KlondikePendingSleepViewModel
        Public ReadOnly Property DevicePendingSleepViewModel As KlondikePendingSleepViewModel
            Get
                Return _pendingSleepViewModel
            End Get
        End Property

        Private ReadOnly _manualRecordingViewModel As KlondikeManualRecordingViewModel
        Public ReadOnly Property ManualRecordingViewModel As KlondikeManualRecordingViewModel
            Get
                Return _manualRecordingViewModel
            End Get
        End Property

        Private ReadOnly _stabilizationViewModel As KlondikeStabilizationViewModel

        Public ReadOnly Property StabilizationViewModel As KlondikeStabilizationViewModel
            Get
                Return _stabilizationViewModel
            End Get
        End Property

        Private _startRecordingState As RecordingState
        Public Property StartRecordingState As RecordingState
            Get
                Return _startRecordingState
            End Get
            Private Set(value As RecordingState)
                _startRecordingState = value
                RaisePropertyChanged(NameOf(StartRecordingState))
            End Set
        End Property

        Private _stopRecordingState As RecordingState
        Public Property StopRecordingState As RecordingState
            Get
                Return _stopRecordingState
            End Get
            Private Set(value As RecordingState)
                _stopRecordingState = value
                RaisePropertyChanged(NameOf(StopRecordingState))
            End Set
        End Property

        Private _stateText As String
        Public Property StateText As String
            Get
                Return _stateText
            End Get
            Private Set(value As String)
                _stateText = value
                RaisePropertyChanged(NameOf(StateText))
            End Set
        End Property

        Private _isInCompanionMode As Boolean
        Public Property IsInCompanionMode As Boolean
            Get
                Return _isInCompanionMode
            End Get
            Set(value As Boolean)
                If _isInCompanionMode <> value Then
                    _isInCompanionMode = value
                    RaisePropertyChanged(NameOf(IsInCompanionMode))
                End If
            End Set
        End Property

        Private _isEndDelaySettingEnabled As Boolean
        ''' <summary>
        ''' The setter is private; only OnYukonSettingsChangedMessage changes this value.
        ''' </summary>
        Public Property IsEndDelaySettingEnabled As Boolean
            Get
                Return _isEndDelaySettingEnabled
            End Get
            Private Set(value As Boolean)
                If _isEndDelaySettingEnabled <> value Then
                    _isEndDelaySettingEnabled = value
                    RaisePropertyChanged(NameOf(IsEndDelaySettingEnabled))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Returns one of two fixed names chosen by IsInCompanionMode at the moment it is read.
        ''' </summary>
        Public ReadOnly Property InitialCompanionModeState As String
            Get
                If IsInCompanionMode Then
                    Return "SnappedState"
                Else
                    Return "NormalState"
                End If
            End Get
        End Property

        ''' <summary>
        ''' Holds whichever ValueBase instance was last reported; it is compared only by reference.
        ''' </summary>
        Private _currentMeasurementMode As ValueBase

        Public ReadOnly Property IsMeasurementModeProfile As Boolean
            Get
                ' True for the custom or library profile instance, False for auto or any other
                ' value. Or evaluates both reference checks, which has no side effects here.
                Return _currentMeasurementMode Is YukonSettingsFactory.StandardMeasurementModeCustomProfileValue Or _currentMeasurementMode Is YukonSettingsFactory.StandardMeasurementModeLibraryProfileValue
            End Get
        End Property

        Public ReadOnly Property IsMeasurementModeAuto As Boolean
            Get
                Return _currentMeasurementMode Is YukonSettingsFactory.StandardMeasurementModeAutoValue
            End Get
        End Property

#End Region

    End Class

End Namespace
