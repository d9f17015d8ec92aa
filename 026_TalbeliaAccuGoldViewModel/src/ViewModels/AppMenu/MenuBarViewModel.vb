' Drives the application menu bar by exposing commands and bindable flags, and it turns menu
' clicks and incoming messenger messages into outgoing messages rather than doing the work itself.
' Every path that starts a measurement (quick start, manual settings, custom or library preset,
' optional settings update) converges on one routine. That routine filters the settings list
' against what the device last reported and hands it to a single guarded step. The step sends a
' set-settings request followed by a start-recording request through the dispatcher helper. The
' enable checks read shared state: the last device state, the selected connection interface,
' whether that step is pending and the connection view model's online flag. File locations and the
' trial mode are obtained by sending messages that carry a callback.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO.Abstractions
Imports System.Threading.Tasks
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.FileDialog
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Connection
Imports Talbelia.Astatine.CryptoStore
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Astatine.Yukon.YukonSettingsFactory


Namespace ViewModels.AppMenu
Public Class MenuBarViewModel
    Inherits ViewModelBase
    Implements IMenuBarStartScreenViewModel

    Private Shared ReadOnly _log As New Logger()

    Private _isInCompanionMode As Boolean

    Public Property IsInCompanionMode As Boolean Implements IMenuBarStartScreenViewModel.IsInCompanionMode
        Get
            Return _isInCompanionMode
        End Get
        Set(value As Boolean)
            ' Only a real change notifies and asks the window to toggle companion mode; assigning
            ' the same value again sends nothing.
            If _isInCompanionMode <> value Then
                _isInCompanionMode = value
                RaisePropertyChanged(NameOf(IsInCompanionMode))
                MessengerInstance.Send(New ToggleWindowCompanionModeMessage())
            End If
        End Set
    End Property

    Public ReadOnly Property AreSettingsEnabled As Boolean
        Get
            ' True only when the state map for the last device state allows changing settings, the
            ' selected interface supports preset mode, no connection step is pending and the
            ' device is online. It has no backing field, so every handler that changes one of
            ' those inputs raises its notification explicitly.
            Return CanChangeSettings(_lastState) AndAlso HasCurrentInterfaceSupportForPresetMode AndAlso Not _isAsyncConnectionTaskRunning AndAlso _yukonConnectionViewModel.IsOnline
        End Get
    End Property

    Public ReadOnly Property QuickStartCommand As RelayCommand Implements IMenuBarStartScreenViewModel.QuickStartCommand

    Public ReadOnly Property ShowProfileLibraryCommand As RelayCommand Implements IMenuBarStartScreenViewModel.ShowProfileLibraryCommand
    Public ReadOnly Property ShowManualSettingsCommand As RelayCommand Implements IMenuBarStartScreenViewModel.ShowManualSettingsCommand
    Public ReadOnly Property ShowProfileFavoritesCommand As RelayCommand Implements IMenuBarStartScreenViewModel.ShowProfileFavoritesCommand
    Public ReadOnly Property ShowTouchDeviceConnectionsCommand As RelayCommand

    Public ReadOnly Property ShowStartMenuCommand As RelayCommand
    Public ReadOnly Property ShowDeviceDashboardCommand As RelayCommand

    Public ReadOnly Property OpenTalbeliaWebsiteCommand As TrackingRelayCommand
    Public ReadOnly Property StartActivationWizardCommand As TrackingRelayCommand

    Public ReadOnly Property OpenCustomTriggerSettingsFolderCommand As TrackingRelayCommand
    Public ReadOnly Property OpenSessionCommand As SendMessageDependingOnMeasuringStateMenuAction(Of OpenSessionMessage)
    Public ReadOnly Property NewSessionCommand As SendMessageDependingOnMeasuringStateMenuAction(Of StartNewSessionMessage)
    Public ReadOnly Property ImportSessionCommand As ImportSessionMenuAction
    Public ReadOnly Property SaveSessionCommand As SaveSessionMenuAction
    Public ReadOnly Property SaveSessionAsCommand As SaveSessionAsMenuAction
    ''' <summary>
    ''' A second, separate instance of the save-as action under its own name, executed when an
    ''' ExportCurrentSessionToFileMessage arrives.
    ''' </summary>
    Public ReadOnly Property ExportCurrentSessionToFileCommand As SaveSessionAsMenuAction
    Public ReadOnly Property CloseConnectionManagementDialogCommand As RelayCommand

    ''' <summary>
    ''' Its IsOnline flag feeds every enable check, and its PropertyChanged event is subscribed in
    ''' the constructor.
    ''' </summary>
    Private ReadOnly _yukonConnectionViewModel As YukonConnectionViewModel

    Private _selectedConnectionInterface As ConnectionInterfaceType

    Public Property SelectedConnectionInterface As ConnectionInterfaceType
        Get
            Return _selectedConnectionInterface
        End Get
        Set(value As ConnectionInterfaceType)
            ' The previous value is captured before Set so the change test below can still compare
            ' against it after the field is overwritten.
            Dim prevValue = _selectedConnectionInterface
            [Set](_selectedConnectionInterface, value)
            ' Both support flags are refreshed on every assignment, including unchanged ones.
            RaisePropertyChanged(NameOf(HasCurrentInterfaceSupportForPresetMode))
            RaisePropertyChanged(NameOf(HasCurrentInterfaceSupportForManualMode))

            ' Only a real change logs and broadcasts the switch. Because this class also listens
            ' for that message, it receives its own broadcast, which
            ' UpdateSelectedConnectionInterface handles without going through this setter again.
            If prevValue <> _selectedConnectionInterface Then
                OnSelectedConnectionInterfaceChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Source of the connection list the availability flags test and of the per-interface stack
    ''' support checks; OnShowTouchDeviceConnectionCommand adds to it at run time.
    ''' </summary>
    Private ReadOnly _connectionTypes As ConnectionTypeDefinitions

    ''' <summary>
    ''' Each availability flag checks whether one connection definition is currently in
    ''' AvailableConnections, so its value can change after connections are added.
    ''' </summary>
    Public ReadOnly Property IsWifiConnectionInterfaceAvailable() As Boolean
        Get
            Return _connectionTypes.AvailableConnections.Contains(_connectionTypes.WiFiYukonManualConnection)
        End Get
    End Property

    Public ReadOnly Property IsApiConnectionInterfaceAvailable() As Boolean
        Get
            Return _connectionTypes.AvailableConnections.Contains(_connectionTypes.ApiKlondikeConnection)
        End Get
    End Property

    Public ReadOnly Property IsSimulatorConnectionInterfaceAvailable() As Boolean
        Get
            Return _connectionTypes.AvailableConnections.Contains(_connectionTypes.UsbSimulatorYukonProfileReplayConnection)
        End Get
    End Property

    Public ReadOnly Property IsUsbSerialConnectionInterfaceAvailable() As Boolean
        Get
            Return _connectionTypes.AvailableConnections.Contains(_connectionTypes.UsbSerialYukonManualConnection)
        End Get
    End Property

    Public ReadOnly Property HasCurrentInterfaceSupportForManualMode()
        Get
            ' Evaluated against the field at each read; code that changes the interface raises
            ' notifications for both support flags.
            Return _connectionTypes.HasInterfaceSupportForStack(_selectedConnectionInterface, ConnectionMeasurementStack.ManualMode)
        End Get
    End Property

    Public ReadOnly Property HasCurrentInterfaceSupportForPresetMode()
        Get
            Return _connectionTypes.HasInterfaceSupportForStack(_selectedConnectionInterface, ConnectionMeasurementStack.PresetMode)
        End Get
    End Property

    Public ReadOnly Property AreCustomTriggerSettingsActive As Boolean
        Get
            ' Read from the loader on every query; the only notification covering it here is the
            ' blanket refresh after a language change.
            Return _triggerSettingsConfigurationLoader.CanLoad()
        End Get
    End Property

    ''' <summary>
    ''' Starts Offline, so the state-map check in AreSettingsEnabled uses that state until the first
    ''' YukonStateChangedMessage arrives.
    ''' </summary>
    Private _lastState As YukonState = YukonState.Offline

    ''' <summary>
    ''' Last settings list reported by YukonSettingsChangedMessage. It starts empty, so before any
    ''' report the optional IC settings are always filtered out.
    ''' </summary>
    Private _lastSettings As IReadOnlyList(Of YukonSetting)

    ''' <summary>
    ''' Settings that FilterForSupportedSettings removes unless the device has reported the
    ''' slow-rise wave mode setting.
    ''' </summary>
    Private ReadOnly _additionalIcSettingIds As IReadOnlyList(Of ItemType)

    Public ReadOnly Property IsTrialModeActive As Boolean
        Get
            ' Each read sends a GetTrialModeMessage through GetTrialMode, so it reflects whatever
            ' the responder supplies at that moment.
            Return GetTrialMode.IsTrialModeActive
        End Get
    End Property

    Public ReadOnly Property MeasurementsLeft As String
        Get
            ' Thresholds: 11 or more uses the due-later text, 2 to 10 the due-soon text, exactly 1
            ' the one-left text, and 0 or any negative count the due-now text without a number.
            Dim measurements = GetTrialMode.MeasurementsRemainingCount

            If measurements > 10 Then
                Return String.Format(My.Resources.ViewModelResources.Activation_MeasurementsLeft_DueLater, measurements)
            ElseIf measurements > 1 Then
                Return String.Format(My.Resources.ViewModelResources.Activation_MeasurementsLeft_DueSoon, measurements)
            ElseIf measurements = 1 Then
                Return String.Format(My.Resources.ViewModelResources.Activation_MeasurementsLeft_OneLeft, measurements)
            Else
                Return My.Resources.ViewModelResources.Activation_MeasurementsLeft_DueNow
            End If
        End Get
    End Property

    Private _settingsWrapper As SettingsWrapper

    Private ReadOnly _dispatcherHelper As IAmADispatcherHelper
    Private ReadOnly _profileFavoritesFilesProvider As IProvideFavoriteProfiles

    Private ReadOnly _fileSystem As IFileSystem

    ''' <summary>
    ''' Compared by reference against the factory's shared mode values in
    ''' OnShowDeviceSettingsMenuMessage. Every assignment in this class uses those shared instances,
    ''' starting with the auto mode.
    ''' </summary>
    Private _currentMeasurementMode As ValueBase = YukonSettingsFactory.StandardMeasurementModeAutoValue

    Private ReadOnly _processStarter As IStartAProcess

    Private ReadOnly _triggerSettingsConfigurationLoader As ILoadTriggerSettingsConfiguration

    Private ReadOnly _saveFileDialogFactory As ISaveFileDialogFactory

    Private ReadOnly _openFileDialogFactory As IOpenFileDialogFactory

    ''' <summary>
    ''' Convenience constructor that supplies a real file system, dispatcher helper, process
    ''' starter, trigger loader and dialog factories to the full constructor, which accepts them as
    ''' parameters.
    ''' </summary>
    Public Sub New(connectionTypes As ConnectionTypeDefinitions, settings As SettingsWrapper, yukonConnectionViewModel As YukonConnectionViewModel, messenger As IMessenger)
        Me.New(
            connectionTypes,
            settings,
            New FileSystem(),
            yukonConnectionViewModel,
            New ViewModel.Helpers.DispatcherHelper(),
            messenger,
            New ProcessStarter(),
            New TriggerSettingsConfigurationLoader(New FileSystem()),
            New SaveFileDialogFactory(),
            New OpenFileDialogFactory()
        )
    End Sub

    Public Sub New(connectionTypes As ConnectionTypeDefinitions,
                   settings As SettingsWrapper,
                   fileSystem As IFileSystem,
                   yukonConnectionViewModel As YukonConnectionViewModel,
                   DispatcherHelper As IAmADispatcherHelper,
                   messenger As IMessenger,
                   processStarter As IStartAProcess,
                   triggerSettingsConfigurationLoader As ILoadTriggerSettingsConfiguration,
                   saveFileDialogFactory As ISaveFileDialogFactory,
                   openFileDialogFactory As IOpenFileDialogFactory)
        MyBase.New(messenger)
        _connectionTypes = connectionTypes
        _fileSystem = fileSystem
        _dispatcherHelper = DispatcherHelper
        _yukonConnectionViewModel = yukonConnectionViewModel
        _processStarter = processStarter
        _triggerSettingsConfigurationLoader = triggerSettingsConfigurationLoader
        _saveFileDialogFactory = saveFileDialogFactory
        _openFileDialogFactory = openFileDialogFactory
        ' Starts empty so FilterForSupportedSettings can run before any settings message arrives.
        _lastSettings = New List(Of YukonSetting)

        _settingsWrapper = settings

        ' Quick start and profile library share the preset check, and manual settings uses the
        ' manual check. The other commands built here from a method get no can-execute check.
        _QuickStartCommand = New TrackingRelayCommand(AddressOf OnQuickStart, AddressOf CanStartWithPreset, NameOf(MenuBarViewModel), NameOf(QuickStartCommand))
        _ShowProfileLibraryCommand = New TrackingRelayCommand(AddressOf OnShowProfileLibrary, AddressOf CanStartWithPreset, NameOf(MenuBarViewModel), NameOf(ShowProfileLibraryCommand))
        _ShowManualSettingsCommand = New TrackingRelayCommand(AddressOf OnShowManualSettings, AddressOf CanStartWithManualSettings, NameOf(MenuBarViewModel), NameOf(ShowManualSettingsCommand))
        _ShowProfileFavoritesCommand = New TrackingRelayCommand(AddressOf OnShowProfileFavorites, NameOf(MenuBarViewModel), NameOf(ShowProfileFavoritesCommand))
        _ShowTouchDeviceConnectionsCommand = New RelayCommand(AddressOf OnShowTouchDeviceConnectionCommand)
        _ShowStartMenuCommand = New RelayCommand(AddressOf OnShowStartMenu)
        _ShowDeviceDashboardCommand = New RelayCommand(AddressOf OnShowDeviceDashboard)
        _OpenTalbeliaWebsiteCommand = New TrackingRelayCommand(AddressOf OnOpenTalbeliaWebsite, NameOf(MenuBarViewModel), "OpenTalbeliaWebsite")
        _StartActivationWizardCommand = New TrackingRelayCommand(AddressOf OnStartActivationWizard, NameOf(MenuBarViewModel), "StartActivationWizzard")
        _OpenCustomTriggerSettingsFolderCommand = New TrackingRelayCommand(AddressOf OnOpenCustomTriggerSettingsFolder, NameOf(MenuBarViewModel), "OpenCustomTriggerSettingsFolder")
        _OpenSessionCommand = New SendMessageDependingOnMeasuringStateMenuAction(Of OpenSessionMessage)(Nothing, "OpenSession")
        _NewSessionCommand = New SendMessageDependingOnMeasuringStateMenuAction(Of StartNewSessionMessage)(Nothing, "NewSession")
        _ImportSessionCommand = New ImportSessionMenuAction(Nothing, "ImportSession")
        _SaveSessionCommand = New SaveSessionMenuAction(Nothing, "SaveSession")
        _SaveSessionAsCommand = New SaveSessionAsMenuAction(Nothing, "SaveSessionAs")
        _ExportCurrentSessionToFileCommand = New SaveSessionAsMenuAction(Nothing, "ExportCurrentSessionToFile")
        _CloseConnectionManagementDialogCommand = New RelayCommand(AddressOf OnCloseConnectionManagementDialog)

        ' Subscribed so IsOnline changes re-evaluate the start commands and AreSettingsEnabled.
        AddHandler _yukonConnectionViewModel.PropertyChanged, AddressOf OnYukonConnectionViewModelPropertyChanged

        ' Registration happens before the interface is set below, so a switch message sent by that
        ' assignment also reaches this instance's own handler.
        MessengerInstance.Register(Of WindowCompanionModeChangedMessage)(Me, AddressOf OnWindowCompanionModeChangedMessage)
        MessengerInstance.Register(Of SwitchConnectionInterfaceMessage)(Me, AddressOf OnSwitchConnectionInterfaceMessage)
        MessengerInstance.Register(Of SwitchConnectionTypeMessage)(Me, AddressOf OnSwitchConnectionTypeMessage)
        MessengerInstance.Register(Of SetQuickStartModeAndStartMeasuringMessage)(Me, AddressOf OnSetQuickStartModeAndStartMeasuring)
        MessengerInstance.Register(Of SetCustomPresetAndStartMeasuringMessage)(Me, AddressOf OnSetCustomPresetAndStartMeasuring)
        MessengerInstance.Register(Of SetLibraryPresetAndStartMeasuringMessage)(Me, AddressOf OnSetLibraryPresetAndStartMeasuring)
        MessengerInstance.Register(Of SetManualSettingsAndStartMeasuringMessage)(Me, AddressOf OnSetManualSettingsAndStartMeasuringMessage)
        MessengerInstance.Register(Of UpdateOptionalDeviceSettingsAndStartMeasuringMessage)(Me, AddressOf OnUpdateOptionalDeviceSettingsAndStartMeasuring)

        MessengerInstance.Register(Of ShowDeviceSettingsMenuMessage)(Me, AddressOf OnShowDeviceSettingsMenuMessage)
        ' An empty property name tells bindings that every property changed, so resource-based
        ' texts such as MeasurementsLeft are read again in the new language.
        MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me, Sub(msg) RaisePropertyChanged(""))
        MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)
        MessengerInstance.Register(Of YukonSettingsChangedMessage)(Me, AddressOf OnYukonSettingsChangedMessage)
        MessengerInstance.Register(Of OpenTalbeliaWebsiteMessage)(Me, Sub() OnOpenTalbeliaWebsite())
        MessengerInstance.Register(Of ExportCurrentSessionToFileMessage)(Me, AddressOf OnExportCurrentSessionToFile)
        MessengerInstance.Register(Of GetSaveFileLocationFromUserMessage)(Me, AddressOf OnGetSaveFileLocationFromUser)
        MessengerInstance.Register(Of RequestImportSessionLocationFromUserMessage)(Me, AddressOf OnGetImportSessionLocationFromUser)
        ' Goes through the setter, so if USB differs from the field's current value it is logged
        ' and broadcast.
        SelectedConnectionInterface = ConnectionInterfaceType.USB

        ' Lists the settings stripped by FilterForSupportedSettings. It includes the slow-rise
        ' flag itself, so an update message carrying that flag is reduced as well.
        _additionalIcSettingIds = New List(Of ItemType) From {ItemTypes.IsSlowRiseWaveModeEnabled, ItemTypes.UseDapAsIcForQuickStart, ItemTypes.UseDlpAsIcForQuickStart}
    End Sub

    Private Sub OnShowDeviceDashboard()
        MessengerInstance.Send(New ShowDeviceDashboardDialogMessage())
    End Sub

    Private Sub OnShowStartMenu()
        MessengerInstance.Send(New ShowMenuMessage())
    End Sub

    Private Sub OnStateChangedMessage(msg As YukonStateChangedMessage)
        ' Stores the state and refreshes only AreSettingsEnabled; the start commands do not depend
        ' on the device state.
        _lastState = msg.Content
        RaisePropertyChanged(NameOf(AreSettingsEnabled))
    End Sub

    Private Sub OnYukonSettingsChangedMessage(msg As YukonSettingsChangedMessage)
        ' Kept only to decide, at the next start, whether the optional IC settings survive
        ' filtering.
        _lastSettings = msg.Content
    End Sub

    Private Sub OnShowDeviceSettingsMenuMessage(obj As ShowDeviceSettingsMenuMessage)
        ' Matches by reference. Manual and auto both open manual settings, custom and library
        ' profiles open the profile library, and any other value opens nothing.
        If _currentMeasurementMode Is StandardMeasurementModeManualValue Or _currentMeasurementMode Is StandardMeasurementModeAutoValue Then
            MessengerInstance.Send(New ShowManualSettingsMessage())
        ElseIf _currentMeasurementMode Is StandardMeasurementModeCustomProfileValue Or _currentMeasurementMode Is StandardMeasurementModeLibraryProfileValue Then
            MessengerInstance.Send(New ShowProfileLibraryMessage())
        End If
    End Sub

    Private Sub OnYukonConnectionViewModelPropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        ' Only IsOnline matters here. ShowProfileFavoritesCommand has no can-execute check, so it
        ' is not refreshed.
        If e.PropertyName Is NameOf(YukonConnectionViewModel.IsOnline) Then
            ShowProfileLibraryCommand.RaiseCanExecuteChanged()
            ShowManualSettingsCommand.RaiseCanExecuteChanged()
            QuickStartCommand.RaiseCanExecuteChanged()
            RaisePropertyChanged(NameOf(AreSettingsEnabled))
        End If
    End Sub

    Private Sub OnShowProfileLibrary()
        MessengerInstance.Send(New ShowProfileLibraryMessage())
    End Sub

    Private Sub OnShowManualSettings()
        MessengerInstance.Send(New ShowManualSettingsMessage())
    End Sub

    Private Sub OnShowProfileFavorites()
        MessengerInstance.Send(New ShowProfileFavoritesMessage())
    End Sub

    Private Function CanStartWithPreset() As Boolean
        ' Shared by quick start and the profile library; starting is disabled while a connection
        ' step is pending or the device is offline.
        Return HasCurrentInterfaceSupportForPresetMode AndAlso Not _isAsyncConnectionTaskRunning AndAlso _yukonConnectionViewModel.IsOnline
    End Function

    Private Function CanStartWithManualSettings() As Boolean
        Return HasCurrentInterfaceSupportForManualMode AndAlso Not _isAsyncConnectionTaskRunning AndAlso _yukonConnectionViewModel.IsOnline
    End Function

    ''' <summary>
    ''' Both switch messages carry an interface and are handled the same way.
    ''' </summary>
    Private Sub OnSwitchConnectionInterfaceMessage(msg As SwitchConnectionInterfaceMessage)
        UpdateSelectedConnectionInterface(msg.ConnectionInterface)
    End Sub

    Private Sub OnSwitchConnectionTypeMessage(msg As SwitchConnectionTypeMessage)
        UpdateSelectedConnectionInterface(msg.ConnectionInterface)
    End Sub

    ''' <summary>
    ''' Writes the field directly instead of using the setter, so handling a switch message neither
    ''' logs nor sends another switch message that would loop back here. It raises every dependent
    ''' notification itself, but not CanExecuteChanged for the start commands.
    ''' </summary>
    Private Sub UpdateSelectedConnectionInterface(value As ConnectionInterfaceType)
        _selectedConnectionInterface = value
        RaisePropertyChanged(NameOf(SelectedConnectionInterface))
        RaisePropertyChanged(NameOf(IsApiConnectionInterfaceAvailable))
        RaisePropertyChanged(NameOf(IsSimulatorConnectionInterfaceAvailable))
        RaisePropertyChanged(NameOf(HasCurrentInterfaceSupportForPresetMode))
        RaisePropertyChanged(NameOf(HasCurrentInterfaceSupportForManualMode))
        RaisePropertyChanged(NameOf(AreSettingsEnabled))
    End Sub

    Private Sub OnSelectedConnectionInterfaceChanged()
        ' Logs the enum type name and value, for example ConnectionInterfaceType.USB.
        _log.Log(LogLevel.Info, $"Connection interface changed to {_selectedConnectionInterface.GetType.Name}.{_selectedConnectionInterface}")
        MessengerInstance.Send(New SwitchConnectionInterfaceMessage(_selectedConnectionInterface))
    End Sub

    ''' <summary>
    ''' The click is routed through a message that this class itself handles, so a quick start sent
    ''' from elsewhere takes the same path.
    ''' </summary>
    Private Sub OnQuickStart()
        _log.Info("Enter")
        MessengerInstance.Send(New SetQuickStartModeAndStartMeasuringMessage())
    End Sub

    Private Sub OnSetQuickStartModeAndStartMeasuring(msg As SetQuickStartModeAndStartMeasuringMessage)
        _log.Info("Enter")
        ' The mode is set first, so the list below reads the auto value from the field.
        SetCurrentMeasurementMode(StandardMeasurementModeAutoValue)

        ' The two IC flags come from the user settings at the moment of the start. The filter
        ' drops them unless the device has reported slow-rise support.
        Dim settings = New List(Of (ItemType, ValueBase)) From {
            (ItemTypes.MeasurementMode, _currentMeasurementMode),
            (ItemTypes.UseDapAsIcForQuickStart, New ValueOfBoolean(_settingsWrapper.UseDapAsIcForQuickStart)),
            (ItemTypes.UseDlpAsIcForQuickStart, New ValueOfBoolean(_settingsWrapper.UseDlpAsIcForQuickStart))
            }
        SetSettingsAndStartMeasuring(settings)
    End Sub

    Private Sub SetCurrentMeasurementMode(newMode As ValueBase)
        _currentMeasurementMode = newMode
        ' Every mode change is announced before the settings request is sent.
        MessengerInstance.Send(New NotifyMeasurementModeChangedMessage(_currentMeasurementMode))
    End Sub

    Private Sub OnSetManualSettingsAndStartMeasuringMessage(msg As SetManualSettingsAndStartMeasuringMessage)
        _log.Info("Enter")
        SetCurrentMeasurementMode(StandardMeasurementModeManualValue)

        ' Unlike the preset starts, no measurement mode entry is added to the list here.
        SetSettingsAndStartMeasuring(msg.Settings)
    End Sub

    Private Sub OnSetCustomPresetAndStartMeasuring(msg As SetCustomPresetAndStartMeasuringMessage)
        _log.Info("Enter")
        SetCurrentMeasurementMode(StandardMeasurementModeCustomProfileValue)
        _log.Info($"Selected custom preset: {msg.PresetFilePath}")

        Dim settings = New List(Of (ItemType, ValueBase)) From {
            (ItemTypes.MeasurementMode, _currentMeasurementMode),
            (ItemTypes.MeasurementProfileFilePath, New ValueOfString(msg.PresetFilePath))
            }
        SetSettingsAndStartMeasuring(settings)
    End Sub

    Private Sub OnSetLibraryPresetAndStartMeasuring(msg As SetLibraryPresetAndStartMeasuringMessage)
        _log.Info("Enter")
        SetCurrentMeasurementMode(StandardMeasurementModeLibraryProfileValue)
        _log.Info($"Selected library preset: {msg.PresetId}")

        Dim settings = New List(Of (ItemType, ValueBase)) From {
            (ItemTypes.MeasurementMode, _currentMeasurementMode),
            (ItemTypes.LibraryProfileId, New ValueOfString(msg.PresetId))
            }
        SetSettingsAndStartMeasuring(settings)
    End Sub

    Private Sub OnUpdateOptionalDeviceSettingsAndStartMeasuring(msg As UpdateOptionalDeviceSettingsAndStartMeasuringMessage)
        _log.Info("Enter")
        ' Leaves the current measurement mode unchanged and only passes the given settings on.
        SetSettingsAndStartMeasuring(msg.Settings)
    End Sub

    Private Sub SetSettingsAndStartMeasuring(settings As List(Of (ItemType, ValueBase)))
        _log.Info("Enter")
        ' The measuring settings dialog is closed before filtering, even if the start is then
        ' skipped because a step is pending.
        MessengerInstance.Send(New CloseMeasuringSettingsDialogMessage())

        settings = FilterForSupportedSettings(settings)
        ClosePreviousConnectionAndStartNewConnectionWithSettingsAsync(settings)
    End Sub

    Private Function FilterForSupportedSettings(settings As List(Of (ItemType, ValueBase))) As List(Of (ItemType, ValueBase))
        ' All settings are kept only if the device's last reported list contains the slow-rise
        ' setting id; otherwise every entry whose item type is in _additionalIcSettingIds is
        ' removed. Example: a quick start list of mode, DAP and DLP becomes just the mode entry
        ' before any settings report, and keeps all three once the slow-rise id has been reported.
        Dim keepAdditionalSettings = _lastSettings.Where(Function(x) x.Identifier.Id = ItemTypes.IsSlowRiseWaveModeEnabled.Id).Count > 0
        Return If(keepAdditionalSettings, settings, settings.Where(Function(x) Not _additionalIcSettingIds.Contains(x.Item1)).ToList())
    End Function

    ''' <summary>
    ''' Set while a settings-and-start step is pending; read by the enable checks and cleared only
    ''' in the UI callback below.
    ''' </summary>
    Private _isAsyncConnectionTaskRunning As Boolean

    Private Sub ClosePreviousConnectionAndStartNewConnectionWithSettingsAsync(settings As List(Of (ItemType, ValueBase)))
        ' A second start while one is pending is dropped with a warning, not queued.
        If _isAsyncConnectionTaskRunning Then
            _log.Warn("There is already a connection task running - skipping.")
            Return
        End If

        ' Set on the calling thread before Task.Run, so a repeat request that arrives before the
        ' background task runs is already rejected.
        _isAsyncConnectionTaskRunning = True
        Task.Run(Sub()
                     ' The sends run through the dispatcher helper, with the settings request
                     ' first so it is delivered before the start-recording request. Then the flag
                     ' is cleared and every dependent command and property is refreshed.
                     _dispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                                MessengerInstance.Send(New RequestSetSettingsMessage(settings))
                                                                MessengerInstance.Send(New TryRequestStartRecordingMessage())
                                                                _isAsyncConnectionTaskRunning = False
                                                                ShowProfileLibraryCommand.RaiseCanExecuteChanged()
                                                                ShowManualSettingsCommand.RaiseCanExecuteChanged()
                                                                QuickStartCommand.RaiseCanExecuteChanged()
                                                                RaisePropertyChanged(NameOf(AreSettingsEnabled))
                                                            End Sub)
                 End Sub)
    End Sub

    Private Sub OnShowTouchDeviceConnectionCommand()
        ' show all touch device connections
        _connectionTypes.Add(_connectionTypes.WiFiYukonManualConnection.GetType())
        ' Adds the types of the WiFi and USB serial manual connections to the definitions, then
        ' refreshes the two flags that test for those connections.
        _connectionTypes.Add(_connectionTypes.UsbSerialYukonManualConnection.GetType())
        RaisePropertyChanged(NameOf(IsWifiConnectionInterfaceAvailable))
        RaisePropertyChanged(NameOf(IsUsbSerialConnectionInterfaceAvailable))
    End Sub

    Private Sub OnWindowCompanionModeChangedMessage(msg As WindowCompanionModeChangedMessage)
        ' Writes the field directly, so mirroring the window's state does not send another toggle
        ' message.
        _isInCompanionMode = msg.Content
        RaisePropertyChanged(NameOf(IsInCompanionMode))
    End Sub

    Private Shared Function CanChangeSettings(state As YukonState) As Boolean
        ' Looks up the UI state map entry for the given device state and allows settings only when
        ' its settings menu state is CanChangeSettings.
        Return KlondikeUiStateMapFactory.Default(state).SettingsMenuState = SettingsMenuState.CanChangeSettings
    End Function

    Private Sub OnOpenCustomTriggerSettingsFolder()
        Try
            ' Explorer's /select switch opens the containing folder with the file highlighted, and
            ' the quotes keep a path with spaces as one argument.
            Dim argument = $"/select,""{_triggerSettingsConfigurationLoader.ConfigurationFilePath}"""
            _processStarter.Start("explorer.exe", argument)
        Catch ex As Exception
            ' Any failure is logged and shown as a warning toast that stays until the user
            ' confirms it.
            _log.Error("Could not open custom trigger settings folder.", ex)
            Dim logMessage = String.Format(CultureInfo.CurrentCulture, My.Resources.ViewModelResources.Toast_OpenCustomTriggersError, ex.Message)
            Dim toastMessage = New ShowToastMessage(New ToastWarning(logMessage, ToastClosingMode.WithUserConfirmation()))
            MessengerInstance.Send(toastMessage)
        End Try
    End Sub

    Private Sub OnStartActivationWizard()
        MessengerInstance.Send(New StartActivationWizardMessage())
    End Sub

    Private Sub OnCloseConnectionManagementDialog()
        MessengerInstance.Send(Of CloseConnectionManagementDialogMessage)(New CloseConnectionManagementDialogMessage)
    End Sub

#Region "Open TALBELIA Website action"

    Private Sub OnOpenTalbeliaWebsite()
        OpenUrl(My.Resources.ViewModelResources.TalbeliaWebsiteUrl)
    End Sub

    Private Sub OpenUrl(webLink As String)
        Try
            ' The address is passed to the process starter as is.
            _processStarter.Start(webLink)
        Catch ex As Exception
            ' On failure the error is logged and a confirmation toast shows both the address and
            ' the error text.
            _log.Error("Could not open URL.", ex)
            Dim message = String.Format(CultureInfo.CurrentCulture, My.Resources.ViewModelResources.Toast_WebsiteAccessor_OpenUrlError, webLink, ex.Message)
            Dim toastMessage = New ShowToastMessage(New ToastWarning(message, ToastClosingMode.WithUserConfirmation()))
            MessengerInstance.Send(toastMessage)
        End Try
    End Sub

#End Region

    Private Sub OnExportCurrentSessionToFile(message As ExportCurrentSessionToFileMessage)
        ' Runs the same save-as action as the export command, with no parameter.
        ExportCurrentSessionToFileCommand.Execute(Nothing)
    End Sub

    Private Sub OnGetSaveFileLocationFromUser(message As GetSaveFileLocationFromUserMessage)
        ' Opens a save dialog with the session title and filter, seeded with the default file name
        ' carried by the message.
        Dim dlg = _saveFileDialogFactory.Create(My.Resources.ViewModelResources.SaveSessionDialogTitle, My.Resources.ViewModelResources.FileDialogFilterAG3Session, message.DefaultFileName)
        ' A cancelled dialog yields an empty string. The callback is invoked either way, so
        ' callers must treat an empty path as a cancel.
        Dim filePath = If(dlg.ShowDialog(), dlg.FileName, "")

        message.Callback.Invoke(filePath)
    End Sub

    Private Sub OnGetImportSessionLocationFromUser(message As RequestImportSessionLocationFromUserMessage)
        ' Opens an open-file dialog with the import title and session filter. Unlike the save
        ' dialog, it offers no default file name.
        Dim dlg = _openFileDialogFactory.Create(My.Resources.ViewModelResources.FileDialogImportJournalSessionTitle, My.Resources.ViewModelResources.OpenSessionDialogFilter)
        ' As with saving, a cancel reaches the callback as an empty string.
        Dim filePath = If(dlg.ShowDialog(), dlg.FileName, "")

        message.Callback.Invoke(filePath)
    End Sub

    Private Function GetTrialMode() As IAmATrialMode
        ' Starts from an unlocked trial. The messenger delivers synchronously, so a responder's
        ' callback replaces result before it is returned; with no responder, the unlocked trial is
        ' returned.
        Dim result As IAmATrialMode = TrialMode.CreateUnlockedTrial()

        MessengerInstance.Send(New GetTrialModeMessage(Sub(trialMode As IAmATrialMode) result = trialMode))

        Return result
    End Function
End Class
End Namespace
