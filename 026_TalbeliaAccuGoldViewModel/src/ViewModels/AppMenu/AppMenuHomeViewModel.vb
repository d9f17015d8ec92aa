' Backs the application's home menu by exposing recent session files, recent and favorite
' measurement profiles, connection interface availability, and commands that either switch menu
' tabs or start a measurement. Starting a measurement goes through the messenger: Quick Start or
' opening a profile sends a Set...AndStartMeasuring message, and this class's own handler records
' the measurement mode, closes the menu and then, on the UI dispatcher, requests the settings
' followed by recording. Shared flags link the members: _isAsyncConnectionTaskRunning blocks
' overlapping starts and feeds the commands' can-execute checks, while _lastState and the
' connection view model's IsOnline decide whether settings can be changed. Each time the menu is
' shown, the recent-file lists are read on a background task and swapped in on the UI thread.
Imports System.Collections.ObjectModel
Imports System.IO.Abstractions
Imports System.Windows
Imports System.Windows.Controls
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Connection
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.AppMenu
Public Class AppMenuHomeViewModel
    Inherits ViewModelBase

    Private Shared ReadOnly _log As New Obdedex.LogWrapper.Logger()
    Private ReadOnly _yukonConnectionViewModel As YukonConnectionViewModel
    ''' <summary>
    ''' Backing list for RecentlyUsedSessionFiles. It is cleared and refilled only inside a
    ''' dispatcher callback, so bindings never read it halfway through a refill.
    ''' </summary>
    Private ReadOnly _recentlyUsedSessionFiles As List(Of FileItem)
    ''' <summary>
    ''' Backing list for RecentlyUsedMeasurementProfiles, refilled together with the session list in
    ''' UpdateMostRecentlyUsedFilesList.
    ''' </summary>
    Private ReadOnly _recentlyUsedMeasurementProfiles As List(Of ProfileFileItem)
    Private ReadOnly _recentlyUsedSessionFilesProvider As IProvideRecentlyUsedFiles
    Private ReadOnly _recentlyUsedMeasurementProfilesProvider As IProvideRecentlyUsedMeasurementProfiles
    Private ReadOnly _connectionTypes As ConnectionTypeDefinitions
    Private ReadOnly _fileSystem As IFileSystem
    Private ReadOnly _dispatcherHelper As IAmADispatcherHelper
    Private ReadOnly _profileFavoritesFilesProvider As IProvideFavoriteProfiles

    Private _isInCompanionMode As Boolean
    Private _selectedConnectionInterface As ConnectionInterfaceType
    Private _mruListIsLoading As Boolean
    Private _isAsyncConnectionTaskRunning As Boolean
    ''' <summary>
    ''' Holds one of the YukonSettingsFactory standard mode values and is compared by reference in
    ''' OnShowDeviceSettingsMenuMessage. Each start handler except the optional-settings one
    ''' overwrites it.
    ''' </summary>
    Private _currentMeasurementMode As ValueBase
    Private _showFeaturedProfiles As Boolean
    ''' <summary>
    ''' Holds the enum's zero value until the first YukonStateChangedMessage arrives, so
    ''' AreSettingsEnabled is judged against that value until then.
    ''' </summary>
    Private _lastState As YukonState = 0

    Public ReadOnly Property RecentlyUsedSessionFiles() As ReadOnlyCollection(Of FileItem)
        Get
            ' Each read wraps the live list in a new read-only view, so raising the property
            ' change makes the binding pick up whatever the list holds at that moment.
            Return New ReadOnlyCollection(Of FileItem)(_recentlyUsedSessionFiles)
        End Get
    End Property

    Public ReadOnly Property RecentlyUsedMeasurementProfiles() As ReadOnlyCollection(Of ProfileFileItem)
        Get
            Return New ReadOnlyCollection(Of ProfileFileItem)(_recentlyUsedMeasurementProfiles)
        End Get
    End Property

    Public ReadOnly Property FeaturedProfileFavorites As Collection(Of ProfileFileItem)
        Get
            ' The provider is queried again on every read and the result is capped at six; for
            ' example, nine favorites give the first six, and zero favorites give an empty
            ' collection.
            Dim profiles = _profileFavoritesFilesProvider.GetProfileFavorites(_fileSystem).Take(6).ToList()
            ' ShowFeaturedProfiles is computed here as a side effect, so it stays False until a
            ' binding first reads FeaturedProfileFavorites.
            _showFeaturedProfiles = profiles.Count > 0
            RaisePropertyChanged("ShowFeaturedProfiles")
            Return New Collection(Of ProfileFileItem)(profiles)
        End Get
    End Property

    Public ReadOnly Property ShowFeaturedProfiles As Boolean
        Get
            Return _showFeaturedProfiles
        End Get
    End Property

    Public ReadOnly Property ProfileFavoritesDropHandler As ProfileFavoritesDropHandler

    Public Property IsInCompanionMode() As Boolean
        Get
            Return _isInCompanionMode
        End Get
        Set(ByVal value As Boolean)
            ' Returning early on an unchanged value means the toggle message is sent only for a
            ' real change.
            If _isInCompanionMode = value Then Return
            _isInCompanionMode = value
            RaisePropertyChanged("IsInCompanionMode")
            ' A WindowCompanionModeChangedMessage coming back is handled by
            ' OnWindowCompanionModeChangedMessage, which writes the field directly instead of
            ' using this setter, so it does not send a second toggle.
            MessengerInstance.Send(New ToggleWindowCompanionModeMessage())
        End Set
    End Property

    Public Property IsMruListLoading() As Boolean
        Get
            Return _mruListIsLoading
        End Get
        Set(ByVal value As Boolean)
            ' MvvmLight's Set assigns the value and raises the change notification only when the
            ' value actually differs.
            [Set](Of Boolean)("IsMruListLoading", _mruListIsLoading, value)
        End Set
    End Property

    Public ReadOnly Property AreSettingsEnabled As Boolean
        Get
            ' Settings are enabled only when the current device state's settings-menu state allows
            ' changes, the selected interface supports preset mode, no start is in progress and
            ' the device is online. Manual-mode support is not considered here.
            Return CanChangeSettings(_lastState) AndAlso
                   HasCurrentInterfaceSupportForPresetMode AndAlso
                   (Not _isAsyncConnectionTaskRunning AndAlso _yukonConnectionViewModel.IsOnline)
        End Get
    End Property

    Public ReadOnly Property ContinueCommand() As RelayCommand
    Public ReadOnly Property QuickStartCommand() As RelayCommand
    Public ReadOnly Property OpenRecentSessionCommand() As RelayCommand(Of RoutedEventArgs)
    Public ReadOnly Property OpenRecentProfileCommand() As RelayCommand(Of ProfileFileItem)
    Public ReadOnly Property GoToPresetsTabCommand() As RelayCommand
    Public ReadOnly Property GoToManualSettingsTabCommand() As RelayCommand
    Public ReadOnly Property GoToProfileFavoritesTabCommand() As RelayCommand
    Public ReadOnly Property OpenPresetFavoriteCommand() As RelayCommand(Of RoutedEventArgs)
    Public ReadOnly Property RemoveProfileFavoriteCommand() As RelayCommand(Of String)
    Public ReadOnly Property ViewProfileCommand() As RelayCommand(Of String)
    Public ReadOnly Property ShowTouchDeviceConnectionsCommand() As RelayCommand

    Public ReadOnly Property AreReachOutMessagesVisible As Boolean
        Get
            ' Always False, so anything bound to it stays hidden.
            Return False
        End Get
    End Property

    Public Property SelectedConnectionInterface() As ConnectionInterfaceType
        Get
            Return _selectedConnectionInterface
        End Get
        Set(ByVal value As ConnectionInterfaceType)
            ' The old value is captured before Set so the broadcast below happens only on a real
            ' change. The two support properties are raised either way because they depend on the
            ' selected interface.
            Dim lastType = _selectedConnectionInterface
            [Set](_selectedConnectionInterface, value)
            RaisePropertyChanged("HasCurrentInterfaceSupportForPresetMode")
            RaisePropertyChanged("HasCurrentInterfaceSupportForManualMode")
            ' OnSelectedConnectionInterfaceChanged broadcasts a SwitchConnectionInterfaceMessage,
            ' which this class also receives. Its handler writes the field directly, which keeps
            ' the echo from looping back through this setter.
            If lastType <> _selectedConnectionInterface Then
                OnSelectedConnectionInterfaceChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property IsWifiConnectionInterfaceAvailable() As Boolean
        Get
            ' Checks whether this particular definition instance is in AvailableConnections.
            ' OnShowTouchDeviceConnectionCommand can add to that list at runtime.
            Return _connectionTypes.AvailableConnections.Contains(_connectionTypes.WiFiKlondikeConnection)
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

    Public ReadOnly Property HasCurrentInterfaceSupportForManualMode
        Get
            ' Asks the connection definitions whether the selected interface can run the
            ' manual-mode stack. This feeds CanStartWithManualSettings.
            Return _connectionTypes.HasInterfaceSupportForStack(_selectedConnectionInterface, ConnectionMeasurementStack.ManualMode)
        End Get
    End Property

    Public ReadOnly Property HasCurrentInterfaceSupportForPresetMode
        Get
            ' Preset-mode support gates Quick Start, the presets tab and AreSettingsEnabled.
            Return _connectionTypes.HasInterfaceSupportForStack(_selectedConnectionInterface, ConnectionMeasurementStack.PresetMode)
        End Get
    End Property

    Public Sub New(ByVal connectionTypes As ConnectionTypeDefinitions, ByVal settings As SettingsWrapper,
                   ByVal yukonConnectionViewModel As YukonConnectionViewModel, ByVal messenger As IMessenger,
                   ByVal profileFavoritesProvider As IProvideFavoriteProfiles)
        ' Convenience constructor that builds the default file system, recent-file providers and
        ' dispatcher helper. It creates two separate FileSystem instances, one for this view model
        ' and one for the profiles provider.
        Me.New(connectionTypes, settings, New FileSystem(),
            New RecentlyUsedFilesProvider(messenger, settings),
            New RecentlyUsedMeasurementProfilesProvider(messenger, settings, New FileSystem()),
            yukonConnectionViewModel, New DispatcherHelper(), messenger, profileFavoritesProvider)
    End Sub

    Public Sub New(ByVal connectionTypes As ConnectionTypeDefinitions, ByVal settings As SettingsWrapper,
                   ByVal fileSystem As IFileSystem,
                   recentlyUsedSessionFilesProvider As IProvideRecentlyUsedFiles,
                   recentlyUsedMeasurementProfilesProvider As IProvideRecentlyUsedMeasurementProfiles,
                   ByVal yukonConnectionViewModel As YukonConnectionViewModel,
                   ByVal DispatcherHelper As IAmADispatcherHelper,
                   ByVal messenger As IMessenger, ByVal profileFavoritesProvider As IProvideFavoriteProfiles)
        MyBase.New(messenger)

        _connectionTypes = connectionTypes
        _fileSystem = fileSystem
        _recentlyUsedSessionFiles = New List(Of FileItem)()
        _recentlyUsedMeasurementProfiles = New List(Of ProfileFileItem)()

        _recentlyUsedSessionFilesProvider = recentlyUsedSessionFilesProvider
        _recentlyUsedMeasurementProfilesProvider = recentlyUsedMeasurementProfilesProvider
        _dispatcherHelper = DispatcherHelper
        _yukonConnectionViewModel = yukonConnectionViewModel
        ' Until a start handler runs, the mode counts as custom profile, so an early
        ' ShowDeviceSettingsMenuMessage leads to the presets menu.
        _currentMeasurementMode = YukonSettingsFactory.StandardMeasurementModeCustomProfileValue
        _profileFavoritesFilesProvider = profileFavoritesProvider

        _ProfileFavoritesDropHandler = New ProfileFavoritesDropHandler()

        ' Continue has no can-execute check, so the menu can always be closed.
        _ContinueCommand = New TrackingRelayCommand(AddressOf OnContinue, "AppMenuHomeViewModel", "Continue")
        ' Quick Start and the presets tab share CanStartWithPreset, so both are enabled and
        ' disabled together.
        _QuickStartCommand =
            New TrackingRelayCommand(AddressOf OnQuickStart, AddressOf CanStartWithPreset,
                                     "AppMenuHomeViewModel", "QuickStartCommand")
        _OpenRecentSessionCommand = New RelayCommand(Of RoutedEventArgs)(AddressOf OnOpenRecentSession)
        _OpenRecentProfileCommand = New RelayCommand(Of ProfileFileItem)(AddressOf OnOpenRecentProfile)
        _OpenPresetFavoriteCommand = New RelayCommand(Of RoutedEventArgs)(AddressOf OnOpenPresetFavorite)

        _GoToPresetsTabCommand =
            New TrackingRelayCommand(AddressOf OnGoToPresetsTab, AddressOf CanStartWithPreset,
                                     "AppMenuHomeViewModel", "GoToPresetsTabCommand")
        _GoToManualSettingsTabCommand =
            New TrackingRelayCommand(AddressOf OnGoToManualSettingsTab, AddressOf CanStartWithManualSettings,
                                     "AppMenuHomeViewModel", "GoToManualSettingsTabCommand")
        _GoToProfileFavoritesTabCommand =
            New TrackingRelayCommand(AddressOf GoToProfileFavoritesTab, "AppMenuHomeViewModel", "GoToProfileFavoritesTabCommand")

        _RemoveProfileFavoriteCommand = New RelayCommand(Of String)(AddressOf OnRemoveProfileFavorite)
        _ViewProfileCommand = New RelayCommand(Of String)(AddressOf OnViewProfile)
        _ShowTouchDeviceConnectionsCommand = New RelayCommand(AddressOf OnShowTouchDeviceConnectionCommand)

        ' Drag-and-drop reordering of favorites is written through to the provider in
        ' OnProfileFavoritesOrderChanged.
        AddHandler ProfileFavoritesDropHandler.FavoritesOrderChanged, AddressOf OnProfileFavoritesOrderChanged

        ' The start commands and AreSettingsEnabled depend on IsOnline, so they have to be
        ' refreshed when the connection view model changes.
        AddHandler _yukonConnectionViewModel.PropertyChanged, AddressOf OnYukonConnectionViewModelPropertyChanged
        AddHandler _profileFavoritesFilesProvider.FavoritesChanged, AddressOf OnFavoritesChanged

        MessengerInstance.Register(Of ShowAppMenuMessage)(Me, AddressOf OnShowAppMenuMessage)
        MessengerInstance.Register(Of WindowCompanionModeChangedMessage)(Me, AddressOf OnWindowCompanionModeChangedMessage)
        MessengerInstance.Register(Of SwitchConnectionInterfaceMessage)(Me, AddressOf OnSwitchConnectionInterfaceMessage)
        MessengerInstance.Register(Of SwitchConnectionTypeMessage)(Me, AddressOf OnSwitchConnectionTypeMessage)
        ' Quick Start sends this message and the same instance handles it, so a start requested
        ' from elsewhere takes the same path as the button.
        MessengerInstance.Register(Of SetQuickStartModeAndStartMeasuringMessage)(Me,
                                                                                 AddressOf OnSetQuickStartModeAndStartMeasuring)
        MessengerInstance.Register(Of SetCustomPresetAndStartMeasuringMessage)(Me,
                                                                               AddressOf OnSetCustomPresetAndStartMeasuring)
        MessengerInstance.Register(Of SetLibraryPresetAndStartMeasuringMessage)(Me,
                                                                                AddressOf OnSetLibraryPresetAndStartMeasuring)
        MessengerInstance.Register(Of SetManualSettingsAndStartMeasuringMessage)(Me,
                                                                                AddressOf OnSetManualSettingsAndStartMeasuringMessage)
        MessengerInstance.Register(Of UpdateOptionalDeviceSettingsAndStartMeasuringMessage)(Me,
                                                                                AddressOf OnUpdateOptionalDeviceSettingsAndStartMeasuring)
        MessengerInstance.Register(Of ShowDeviceSettingsMenuMessage)(Me, AddressOf OnShowDeviceSettingsMenuMessage)
        MessengerInstance.Register(Of DisplayLanguageChangedMessage)(Me,
                                                                     Sub(msg)
                                                                         RaisePropertyChanged("")
                                                                     End Sub)
        ' Caches the device state for CanChangeSettings.
        MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)
        MessengerInstance.Register(Of ProfileLibraryImportFinishedMessage)(Me, AddressOf RefreshProfileFavorites)

        ' This is assigned last, after every handler is registered. If the saved interface differs
        ' from the current value, the setter logs and broadcasts it, and this instance's own
        ' SwitchConnectionInterfaceMessage handler also receives that broadcast.
        SelectedConnectionInterface = settings.LastConnectionInterface

    End Sub

    ''' <summary>
    ''' Adapts the import-finished message to the parameterless refresh, so newly imported profiles
    ''' show up in the recent and featured lists.
    ''' </summary>
    Private Sub RefreshProfileFavorites(ByVal message As ProfileLibraryImportFinishedMessage)
        RefreshProfileFavorites()
    End Sub

    Private Sub OnStateChangedMessage(msg As YukonStateChangedMessage)
        _lastState = msg.Content
        ' Only AreSettingsEnabled reads _lastState, so only that property is refreshed.
        RaisePropertyChanged(NameOf(AreSettingsEnabled))
    End Sub

    Private Sub OnProfileFavoritesOrderChanged(sender As Object, e As ProfileFavoritesOrderChangedEventArgs)
        ' Persists the new position first. The featured list is then raised again, which makes the
        ' binding re-query the provider in the new order.
        _profileFavoritesFilesProvider.Reorder(_fileSystem, e.Item, e.InsertIndex)
        UpdateFeaturedProfileFavorites()
    End Sub

    Private Sub OnFavoritesChanged(sender As Object, e As EventArgs)
        UpdateFeaturedProfileFavorites()
    End Sub

    ''' <summary>
    ''' Opens the menu that matches the last measurement mode: manual goes to manual settings,
    ''' custom or library profile goes to presets, and auto goes to the app menu. Each value this
    ''' class assigns to _currentMeasurementMode falls into one of these branches.
    ''' </summary>
    Private Sub OnShowDeviceSettingsMenuMessage(ByVal obj As ShowDeviceSettingsMenuMessage)
        If _currentMeasurementMode Is YukonSettingsFactory.StandardMeasurementModeManualValue Then _
            MessengerInstance.Send(New ShowManualSettingsAppMenuMessage())
        If _currentMeasurementMode Is YukonSettingsFactory.StandardMeasurementModeCustomProfileValue Or
           _currentMeasurementMode Is YukonSettingsFactory.StandardMeasurementModeLibraryProfileValue Then _
            MessengerInstance.Send(New ShowPresetsAppMenuMessage())
        If _currentMeasurementMode Is YukonSettingsFactory.StandardMeasurementModeAutoValue Then _
            MessengerInstance.Send(New ShowAppMenuMessage(True))
    End Sub

    ''' <summary>
    ''' Both start-command predicates and AreSettingsEnabled read IsOnline, so their can-execute
    ''' state and binding are refreshed here when that property is reported.
    ''' </summary>
    Private Sub OnYukonConnectionViewModelPropertyChanged(ByVal sender As Object,
                                                          ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        If e.PropertyName Is "IsOnline" Then
            GoToPresetsTabCommand.RaiseCanExecuteChanged()
            GoToManualSettingsTabCommand.RaiseCanExecuteChanged()
            QuickStartCommand.RaiseCanExecuteChanged()
            RaisePropertyChanged(NameOf(AreSettingsEnabled))
        End If
    End Sub

    Private Sub OnGoToPresetsTab()
        MessengerInstance.Send(New GoToAppMenuPresetsTabMessage())
    End Sub

    Private Sub OnGoToManualSettingsTab()
        MessengerInstance.Send(New GoToAppMenuManualSettingsTabMessage())
    End Sub

    Private Sub GoToProfileFavoritesTab()
        MessengerInstance.Send(New GoToAppMenuProfileFavoritesTabMessage())
    End Sub

    ''' <summary>
    ''' Starting with a preset requires preset support on the selected interface, no start already
    ''' queued and an online device.
    ''' </summary>
    Private Function CanStartWithPreset() As Boolean
        Return HasCurrentInterfaceSupportForPresetMode AndAlso
               Not _isAsyncConnectionTaskRunning AndAlso _yukonConnectionViewModel.IsOnline
    End Function

    Private Function CanStartWithManualSettings() As Boolean
        Return HasCurrentInterfaceSupportForManualMode AndAlso
               Not _isAsyncConnectionTaskRunning AndAlso _yukonConnectionViewModel.IsOnline
    End Function

    Private Sub OnSwitchConnectionInterfaceMessage(msg As SwitchConnectionInterfaceMessage)
        UpdateSelectedConnectionInterface(msg.ConnectionInterface)
    End Sub


    Private Sub OnSwitchConnectionTypeMessage(msg As SwitchConnectionTypeMessage)
        UpdateSelectedConnectionInterface(msg.ConnectionInterface)
    End Sub

    ''' <summary>
    ''' Handles an interface switch announced by the messenger. It writes the backing field
    ''' directly, which skips the setter's re-broadcast, and then raises every dependent property
    ''' that it lists.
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

    Private Sub OnShowAppMenuMessage(msg As ShowAppMenuMessage)
        ' The recent lists and featured favorites are reloaded every time the menu is shown, so
        ' files and favorites changed elsewhere appear.
        RefreshProfileFavorites()

        MessengerInstance.Send(New RequestTrialStatusRefreshMessage())

    End Sub

    Private Sub RefreshProfileFavorites()
        UpdateMostRecentlyUsedFilesList()
        UpdateFeaturedProfileFavorites()
    End Sub

    Private Sub OnContinue()
        ' Closing the menu is done only by message, and every start and open path calls this
        ' method.
        MessengerInstance.Send(New CloseAppMenuMessage())
    End Sub

    Private Sub OnSelectedConnectionInterfaceChanged()
        _log.Log(LogLevel.Info,
                 "Connection interface changed to " & _selectedConnectionInterface.GetType().Name & "." &
                 _selectedConnectionInterface.ToString())
        ' This message reaches other listeners and also this class's own
        ' UpdateSelectedConnectionInterface.
        MessengerInstance.Send(New SwitchConnectionInterfaceMessage(_selectedConnectionInterface))
    End Sub

    Private Sub OnQuickStart()
        _log.Info("Enter")
        ' The start is routed through the messenger rather than calling the handler directly.
        ' OnSetQuickStartModeAndStartMeasuring receives it.
        MessengerInstance.Send(New SetQuickStartModeAndStartMeasuringMessage())
    End Sub

    Private Sub OnSetQuickStartModeAndStartMeasuring(msg As SetQuickStartModeAndStartMeasuringMessage)
        _log.Info("Enter")
        _currentMeasurementMode = YukonSettingsFactory.StandardMeasurementModeAutoValue
        ' Quick Start sends only the measurement mode item, set to the auto value.
        Dim setModeItems As New List(Of (ItemType, ValueBase)) From {
            (ItemTypes.MeasurementMode, _currentMeasurementMode)}
        SetSettingsAndStartMeasuring(setModeItems)
    End Sub

    Private Sub OnSetManualSettingsAndStartMeasuringMessage(msg As SetManualSettingsAndStartMeasuringMessage)
        _log.Info("Enter")
        _currentMeasurementMode = YukonSettingsFactory.StandardMeasurementModeManualValue
        ' The message's settings are passed on unchanged; no mode item is added here, only the
        ' local mode is recorded.
        SetSettingsAndStartMeasuring(msg.Settings)
    End Sub

    Private Sub OnSetCustomPresetAndStartMeasuring(msg As SetCustomPresetAndStartMeasuringMessage)
        _log.Info("Enter")
        _currentMeasurementMode = YukonSettingsFactory.StandardMeasurementModeCustomProfileValue
        _log.Info($"Selected custom preset: {msg.PresetFilePath}")
        ' A custom preset needs two items: the custom-profile mode and the preset's file path
        ' wrapped as a ValueOfString.
        Dim setModeItems As New List(Of (ItemType, ValueBase)) From {
            (ItemTypes.MeasurementMode, _currentMeasurementMode),
            (ItemTypes.MeasurementProfileFilePath, New ValueOfString(msg.PresetFilePath))}
        SetSettingsAndStartMeasuring(setModeItems)
    End Sub

    Private Sub OnSetLibraryPresetAndStartMeasuring(msg As SetLibraryPresetAndStartMeasuringMessage)
        _log.Info("Enter")
        _currentMeasurementMode = YukonSettingsFactory.StandardMeasurementModeLibraryProfileValue
        _log.Info($"Selected library preset: {msg.PresetId}")
        ' A library preset is identified by its id rather than a file path.
        Dim setModeItems As New List(Of (ItemType, ValueBase)) From {
            (ItemTypes.MeasurementMode, _currentMeasurementMode),
            (ItemTypes.LibraryProfileId, New ValueOfString(msg.PresetId))}
        SetSettingsAndStartMeasuring(setModeItems)
    End Sub

    Private Sub OnUpdateOptionalDeviceSettingsAndStartMeasuring(msg As UpdateOptionalDeviceSettingsAndStartMeasuringMessage)
        _log.Info("Enter")
        ' The measurement mode is left untouched, so the device settings menu keeps routing to the
        ' last mode that was started.
        SetSettingsAndStartMeasuring(msg.Settings)
    End Sub

    Private Sub SetSettingsAndStartMeasuring(ByVal settings As List(Of (ItemType, ValueBase)))
        _log.Info("Enter")
        ' The menu is closed before the connection work is queued.
        OnContinue()
        ClosePreviousConnectionAndStartNewConnectionWithSettingsAsync(settings)
    End Sub

    Private Sub ClosePreviousConnectionAndStartNewConnectionWithSettingsAsync(
        ByVal settings As List(Of (ItemType, ValueBase)))
        ' Disallow additional invocations until initial task completes

        If _isAsyncConnectionTaskRunning = True Then
            _log.Warn("There is already a connection task running - skipping.")
            Return
        End If

        ' This flag is set before the task is queued and cleared only in the dispatcher callback
        ' below, which covers the whole gap between request and completion.
        _isAsyncConnectionTaskRunning = True

        ' The background task only hops back to the UI dispatcher, so the sends and the flag reset
        ' all run on the UI thread.
        Task.Run(Sub()
                     _dispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                                ' Settings are requested before recording is tried,
                                                                ' so recording starts with the new settings.
                                                                MessengerInstance.Send(
                                                                    New RequestSetSettingsMessage(settings))
                                                                MessengerInstance.Send(New TryRequestStartRecordingMessage())
                                                                ' Clearing the flag and then refreshing every
                                                                ' can-execute and AreSettingsEnabled re-enables the
                                                                ' start commands.
                                                                _isAsyncConnectionTaskRunning = False
                                                                GoToPresetsTabCommand.RaiseCanExecuteChanged()
                                                                GoToManualSettingsTabCommand.RaiseCanExecuteChanged()
                                                                QuickStartCommand.RaiseCanExecuteChanged()
                                                                RaisePropertyChanged(NameOf(AreSettingsEnabled))
                                                            End Sub)
                 End Sub)
    End Sub

    Private Sub OnOpenRecentSession(ByVal args As RoutedEventArgs)
        _log.Info("Enter")
        ' The routed event's source must be the ListView; the path is read from the selected
        ' FileItem before the selection is cleared.
        Dim lb As ListView = CType(args.Source, ListView)
        ' If clearing the selection raises this event again, this check returns early so nothing
        ' is sent twice.
        If lb.SelectedItem Is Nothing Then Return
        Dim file = CType(lb.SelectedItem, FileItem).FilePath
        lb.SelectedItem = Nothing
        lb.SelectedIndex = -1
        MessengerInstance.Send(New OpenSessionFromFileMessage(file))
        OnContinue()
    End Sub

    Private Sub OnOpenRecentProfile(ByVal selectedProfile As ProfileFileItem)
        _log.Info("Enter")
        ' A profile with a non-empty Id is opened as a library preset; for example, Id "" with
        ' FilePath set goes to the custom-preset branch with that path.
        If Not String.IsNullOrEmpty(selectedProfile.Id) Then
            MessengerInstance.Send(New SetLibraryPresetAndStartMeasuringMessage(selectedProfile.Id))
        Else
            MessengerInstance.Send(New SetCustomPresetAndStartMeasuringMessage(selectedProfile.FilePath))
        End If
        OnContinue()
    End Sub

    Private Sub OnOpenPresetFavorite(ByVal args As RoutedEventArgs)
        _log.Info("Enter")
        Dim lb As ListView = CType(args.Source, ListView)
        If lb.SelectedItem Is Nothing Then Return
        Dim selectedFavoriteId = CType(lb.SelectedItem, ProfileFileItem)
        lb.SelectedItem = Nothing
        lb.SelectedIndex = -1
        ' Favorites are always opened as library presets by Id, with no file-path fallback.
        MessengerInstance.Send(New SetLibraryPresetAndStartMeasuringMessage(selectedFavoriteId.Id))
        OnContinue()
    End Sub

    Private Sub OnRemoveProfileFavorite(ByVal profileId As String)
        ' The featured list is not refreshed here; it updates only if the provider raises
        ' FavoritesChanged, which is handled by OnFavoritesChanged.
        Me._profileFavoritesFilesProvider.Remove(profileId)
    End Sub

    Private Sub OnViewProfile(ByVal profileId As String)
        ' The presets tab is opened first so the library is showing when the view-profile request
        ' arrives.
        OnGoToPresetsTab()
        MessengerInstance.Send(New ViewProfileInProfileLibraryMessage(profileId))
    End Sub

    Private Sub OnShowTouchDeviceConnectionCommand()
        ' Adds the Wi-Fi and USB serial connection types to the definitions and raises just those
        ' two availability properties.
        _connectionTypes.Add(_connectionTypes.WiFiKlondikeConnection.GetType())
        _connectionTypes.Add(_connectionTypes.UsbSerialYukonManualConnection.GetType())
        RaisePropertyChanged("IsWifiConnectionInterfaceAvailable")
        RaisePropertyChanged("IsUsbSerialConnectionInterfaceAvailable")
    End Sub

    Private Sub OnWindowCompanionModeChangedMessage(msg As WindowCompanionModeChangedMessage)
        ' The field is written directly so that the setter's ToggleWindowCompanionModeMessage is
        ' not sent in reply to this notification.
        _isInCompanionMode = msg.Content
        RaisePropertyChanged("IsInCompanionMode")
    End Sub

    Private Sub UpdateMostRecentlyUsedFilesList()
        Try
            ' Set on the calling thread before the background read begins, so the view shows
            ' loading right away.
            IsMruListLoading = True
            Task.Run(Sub()
                         Try
                         ' The provider reads happen on a thread-pool thread, away from the UI.
                         Dim sessionFiles = _recentlyUsedSessionFilesProvider.GetSessionFilenames(_fileSystem)
                         Dim profiles = _recentlyUsedMeasurementProfilesProvider.GetRecentProfiles()

                         _dispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                                    ' The lists are replaced only on the UI thread, and
                                                                    ' the property changes are raised after both are
                                                                    ' refilled.
                                                                    _recentlyUsedSessionFiles.Clear()
                                                                    _recentlyUsedSessionFiles.AddRange(sessionFiles)

                                                                    _recentlyUsedMeasurementProfiles.Clear()
                                                                    _recentlyUsedMeasurementProfiles.AddRange(profiles)

                                                                    IsMruListLoading = False
                                                                    RaisePropertyChanged(
                                                                    NameOf(RecentlyUsedSessionFiles))
                                                                    RaisePropertyChanged(
                                                                        NameOf(RecentlyUsedMeasurementProfiles))
                                                                End Sub)
                         Catch ex As Exception
                             ' If a provider call fails, the lists keep their previous contents
                             ' and only the loading flag is cleared on the UI thread.
                             _log.Error("Error while loading recently used files", ex)
                             _dispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                                        IsMruListLoading = False
                                                                    End Sub)
                         End Try
                     End Sub)
        Catch ex As Exception
            ' This outer handler covers failures while setting the flag or queuing the task, not
            ' errors inside the task.
            _log.Error("Error while loading recently used files", ex)
            _dispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                       IsMruListLoading = False
                                                   End Sub)
        End Try
    End Sub

    Private Sub UpdateFeaturedProfileFavorites()
        ' The notification is marshalled to the UI thread because FavoritesChanged can be raised
        ' from any thread. The getter then re-queries the provider and updates
        ' ShowFeaturedProfiles.
        _dispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                   RaisePropertyChanged((NameOf(FeaturedProfileFavorites)))
                                               End Sub)
    End Sub

    Private Shared Function CanChangeSettings(ByVal state As YukonState) As Boolean
        ' Looks up the UI state map entry for the given device state and allows settings only when
        ' its settings-menu state is CanChangeSettings.
        Return (Device.KlondikeUiStateMapFactory.Default.Item(state).SettingsMenuState = SettingsMenuState.CanChangeSettings)
    End Function

End Class
End Namespace
