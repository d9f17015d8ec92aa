' Drives the connect and disconnect controls for a device connection. It turns device state
' messages from the messenger into button states, an icon state, an online flag and a status text,
' and it turns the Start and Stop commands into close, switch and open request messages. It tracks
' two interfaces: the one selected in the UI and the active one that was last started. The
' device's real state is shown only when the two match; otherwise the controls show Offline. Start
' work runs on a background task whose continuation refreshes the UI, and closing either settings
' dialog reverts an unapplied selection to the active interface.
Option Explicit On

Imports System.Threading.Tasks
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.Device.Connection
    Public Class YukonConnectionViewModel
        Inherits ViewModelBase

        ''' <summary>
        ''' Supplies the default measurement stack for an interface; StartConnection sends it along
        ''' with the connection type switch.
        ''' </summary>
        Private ReadOnly _connectionDefinitions As ConnectionTypeDefinitions

        Private ReadOnly _startConnectionCommand As RelayCommand
        Private ReadOnly _stopConnectionCommand As RelayCommand

        ''' <summary>
        ''' Maps each device state to the button, icon and online values shown for it. Filled once
        ''' in the constructor and only read afterwards.
        ''' </summary>
        Private _uiStateMap As Dictionary(Of YukonState, UiState)
        ''' <summary>
        ''' Per interface, holds the display name and the identifier triple used to find the serial
        ''' in device info messages. Only USB and WifiAccessPoint have entries.
        ''' </summary>
        Private _connectionDeviceInfoMap As Dictionary(Of ConnectionInterfaceType, ConnectionDeviceInfo)

        Private _startConnectionState As StartConnectionState
        ''' <summary>
        ''' Bound by the view. The setter is private and always raises PropertyChanged, even when
        ''' the value is unchanged; only SetUiState assigns it.
        ''' </summary>
        Public Property StartConnectionState As StartConnectionState
            Get
                Return _startConnectionState
            End Get
            Private Set(value As StartConnectionState)
                _startConnectionState = value
                RaisePropertyChanged(NameOf(StartConnectionState))
            End Set
        End Property

        Private _stopConnectionState As StopConnectionState
        Public Property StopConnectionState As StopConnectionState
            Get
                Return _stopConnectionState
            End Get
            Private Set(value As StopConnectionState)
                _stopConnectionState = value
                RaisePropertyChanged(NameOf(StopConnectionState))
            End Set
        End Property

        Private _connectionIconState As ConnectionIconState
        Public Property ConnectionIconState As ConnectionIconState
            Get
                Return _connectionIconState
            End Get
            Private Set(value As ConnectionIconState)
                _connectionIconState = value
                RaisePropertyChanged(NameOf(ConnectionIconState))
            End Set
        End Property

        Private _isOnline As Boolean
        Public Property IsOnline As Boolean
            Get
                Return _isOnline
            End Get
            Private Set(value As Boolean)
                _isOnline = value
                RaisePropertyChanged(NameOf(IsOnline))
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

        Private _connectedDeviceIdentifier As String
        ''' <summary>
        ''' The setter is public, unlike the other display properties, and it raises PropertyChanged
        ''' on every assignment. Inside this class it is set to empty in the constructor and rebuilt
        ''' on each device info message.
        ''' </summary>
        Public Property ConnectedDeviceIdentifier As String
            Get
                Return _connectedDeviceIdentifier
            End Get
            Set(value As String)
                _connectedDeviceIdentifier = value
                RaisePropertyChanged(NameOf(ConnectedDeviceIdentifier))
            End Set
        End Property

        ''' <summary>
        ''' The interface currently chosen in the UI. It can differ from the active interface until
        ''' Start is pressed or a dialog close reverts it.
        ''' </summary>
        Private _selectedConnection As ConnectionInterfaceType
        ''' <summary>
        ''' The interface that was last started. Device state messages and device info always refer
        ''' to this one, not to the selection.
        ''' </summary>
        Private _activeConnectionInterface As ConnectionInterfaceType
        ''' <summary>
        ''' The latest device state reported by the messenger. It is kept even while a start task
        ''' runs or another interface is selected, so RefreshSelectedConnection can restore it
        ''' later.
        ''' </summary>
        Private _activeConnectionUiState As YukonState

        Public Property ActiveConnectionInterface As ConnectionInterfaceType
            Get
                Return _activeConnectionInterface
            End Get
            Set(value As ConnectionInterfaceType)
                ' MVVM Light's Set raises PropertyChanged only when the new value differs from the
                ' stored one.
                [Set](_activeConnectionInterface, value)
            End Set
        End Property

        ''' <summary>
        ''' Holds the continuation of the last start, not the start itself. It therefore counts as
        ''' running until RefreshSelectedConnection has also finished. Stop tasks are not stored
        ''' here.
        ''' </summary>
        Private _connectionTask As Task

        Private ReadOnly Property IsConnectionTaskRunning As Boolean
            Get
                ' False before the first Start, because the field is still Nothing. A faulted or
                ' cancelled task counts as completed.
                Return _connectionTask IsNot Nothing AndAlso Not _connectionTask.IsCompleted
            End Get
        End Property

        Private ReadOnly Property IsSelectedConnectionActive As Boolean
            Get
                Return _selectedConnection = ActiveConnectionInterface
            End Get
        End Property

        Public ReadOnly Property StartConnectionCommand As RelayCommand
            Get
                Return _startConnectionCommand
            End Get
        End Property

        Public ReadOnly Property StopConnectionCommand As RelayCommand
            Get
                Return _stopConnectionCommand
            End Get
        End Property

        ''' <summary>
        ''' Both maps are built before any handler is registered, because SetUiState and
        ''' BuildDeviceIdentifier read them. The initial state is USB selected and active, shown as
        ''' Offline, so Start is enabled.
        ''' </summary>
        Public Sub New(connectionDefinitions As ConnectionTypeDefinitions, messenger As IMessenger)
            MyBase.New(messenger)

            _connectionDefinitions = connectionDefinitions

            BuildUiStateMap()
            BuildConnectionDeviceInfoMap()

            MessengerInstance.Register(Of YukonStateChangedMessage)(Me, AddressOf OnYukonStateChangedMessage)
            MessengerInstance.Register(Of YukonDeviceInfoChangedMessage)(Me, AddressOf OnYukonDeviceInfoChangedMessage)
            MessengerInstance.Register(Of SwitchConnectionInterfaceMessage)(Me, AddressOf OnSwitchConnectionInterfaceMessage)
            ' Closing either dialog discards a selection that was never started, so the controls
            ' fall back to the active interface.
            MessengerInstance.Register(Of CloseMeasuringSettingsDialogMessage)(Me, Sub() ResetSelectedConnection())
            MessengerInstance.Register(Of CloseConnectionManagementDialogMessage)(Me, Sub() ResetSelectedConnection())

            _startConnectionCommand = New RelayCommand(AddressOf OnStartConnection, AddressOf CanStartConnection)
            _stopConnectionCommand = New RelayCommand(AddressOf OnStopConnection, AddressOf CanStopConnection)
            _selectedConnection = ConnectionInterfaceType.USB
            _activeConnectionInterface = ConnectionInterfaceType.USB
            _activeConnectionUiState = YukonState.Offline

            ConnectedDeviceIdentifier = String.Empty

            SetUiStateText(YukonState.Offline)
            ' Uses the Offline entry of the state map: Start enabled, Stop not available, offline
            ' icon, not online.
            SetUiState(YukonState.Offline)
        End Sub

        ''' <summary>
        ''' When the selection differs from the active interface, the selection is reverted and the
        ''' reverted value is broadcast. This instance is itself registered for
        ''' SwitchConnectionInterfaceMessage, so the send also reaches
        ''' OnSwitchConnectionInterfaceMessage here, which refreshes the controls.
        ''' </summary>
        Private Sub ResetSelectedConnection()
            If Not IsSelectedConnectionActive Then
                _selectedConnection = ActiveConnectionInterface
                MessengerInstance.Send(New SwitchConnectionInterfaceMessage(_selectedConnection))
            End If
        End Sub

        ''' <summary>
        ''' Applies the buttons for the selected interface without touching StateText. Example: the
        ''' active USB device is Online and the user selects WifiAccessPoint. The controls then show
        ''' Offline, so Start is enabled for the new interface, while the status text still
        ''' describes the USB device.
        ''' </summary>
        Private Sub RefreshSelectedConnection()
            If IsSelectedConnectionActive Then
                SetUiState(_activeConnectionUiState)
            Else
                SetUiState(YukonState.Offline)
            End If
        End Sub

        ''' <summary>
        ''' During a start task the selection is only recorded and the Connecting controls stay in
        ''' place. The task's continuation calls RefreshSelectedConnection and uses whatever
        ''' selection is current by then.
        ''' </summary>
        Private Sub OnSwitchConnectionInterfaceMessage(msg As SwitchConnectionInterfaceMessage)
            _selectedConnection = msg.ConnectionInterface

            If Not IsConnectionTaskRunning Then
                RefreshSelectedConnection()
            End If
        End Sub

        ''' <summary>
        ''' Captures the selection into ActiveConnectionInterface before the task starts, so
        ''' StartConnection and later state messages refer to the interface that was pressed.
        ''' </summary>
        Private Sub OnStartConnection()
            ActiveConnectionInterface = _selectedConnection

            SetUiStateText(YukonState.Connecting)
            SetUiState(YukonState.Connecting)

            ' ContinueWith is given no options, so the refresh runs after StartConnection whether
            ' it finished normally or threw. The stored task is that continuation, so
            ' CanStartConnection and CanStopConnection stay false until the refresh has run.
            _connectionTask = Task.Run(Sub() StartConnection()).ContinueWith(Sub(t) RefreshSelectedConnection())
        End Sub

        Private Sub OnStopConnection()
            SetUiStateText(YukonState.Disconnecting)
            SetUiState(YukonState.Disconnecting)

            ' This task is not stored in _connectionTask. State messages that arrive during the
            ' stop are therefore applied at once, and both commands depend only on their button
            ' states during a stop.
            Task.Run(Sub() StopConnection()).ContinueWith(Sub(t) RefreshSelectedConnection())
        End Sub

        Private Sub StartConnection()
            ' The order matters: the current connection is closed first, then the type and its
            ' default measurement stack are switched, and only then is the new connection opened.
            ' ActiveConnectionInterface is used, which was recorded when Start was pressed, so a
            ' later change of the selection does not affect this connection.
            Dim measurementStack = _connectionDefinitions.GetDefaultMeasurementStackForInterface(ActiveConnectionInterface)

            MessengerInstance.Send(New RequestCloseDeviceConnectionMessage())
            MessengerInstance.Send(New SwitchConnectionTypeMessage(ActiveConnectionInterface, measurementStack))
            MessengerInstance.Send(New RequestOpenDeviceConnectionMessage())
        End Sub

        Private Sub StopConnection()
            ' Unlike StartConnection, this does not switch the type or open anything afterwards,
            ' and the active interface stays as it was.
            MessengerInstance.Send(New RequestCloseDeviceConnectionMessage())
        End Sub

        ''' <summary>
        ''' Busy and NotAvailable both disable Start. For example, the Connecting state sets Busy,
        ''' so a second press is blocked even before the task is stored.
        ''' </summary>
        Private Function CanStartConnection() As Boolean
            Return _startConnectionState = StartConnectionState.Enabled AndAlso Not IsConnectionTaskRunning
        End Function

        ''' <summary>
        ''' Stop is enabled by the Enabled value, which most connected, busy and disconnect-error
        ''' states in the map set, and it is blocked while a start task is still pending.
        ''' </summary>
        Private Function CanStopConnection() As Boolean
            Return _stopConnectionState = StopConnectionState.Enabled AndAlso Not IsConnectionTaskRunning
        End Function

        ''' <summary>
        ''' The state is always recorded. Text and controls are updated only when no start task is
        ''' running; otherwise the Connecting display set by OnStartConnection stays until the
        ''' continuation refreshes the controls.
        ''' </summary>
        Private Sub OnYukonStateChangedMessage(msg As YukonStateChangedMessage)
            _activeConnectionUiState = msg.Content

            If Not IsConnectionTaskRunning Then
                ' The text always follows the active device, even when another interface is
                ' selected. The buttons change only if the selection matches the active interface.
                SetUiStateText(_activeConnectionUiState)

                If IsSelectedConnectionActive Then
                    SetUiState(msg.Content)
                End If
            End If
        End Sub

        Private Sub OnYukonDeviceInfoChangedMessage(msg As YukonDeviceInfoChangedMessage)
            ConnectedDeviceIdentifier = BuildDeviceIdentifier(msg.Content)
        End Sub

        ''' <summary>
        ''' The serial is looked up by the triple of the active interface. Example: USB is active
        ''' and an info item with triple (SensorID, Digitizer, AccuGoldUsbDevice) has Data "12345",
        ''' which gives "Digitizer 12345".
        ''' </summary>
        Private Function BuildDeviceIdentifier(deviceInfos As YukonDeviceInfos) As String
            If Not _connectionDeviceInfoMap.ContainsKey(ActiveConnectionInterface) Then
                ' An active interface that is not in the map yields an empty identifier rather
                ' than an exception.
                Return String.Empty
            End If

            Dim deviceInfo = _connectionDeviceInfoMap(ActiveConnectionInterface)

            Dim deviceIdentifierItem = deviceInfos.Infos.FirstOrDefault(Function(i) i.IdentifierTriple.Equals(deviceInfo.SerialIdentifier))
            ' The null-conditional chain gives Nothing when no item matches or the item has no
            ' Result. That case falls through to the name-only return below.
            Dim serial = deviceIdentifierItem?.Result?.Data

            If String.IsNullOrEmpty(serial) Then
                ' Without a serial, only the display name is shown, for example "Digitizer" for
                ' USB.
                Return deviceInfo.Name
            End If

            Return deviceInfo.Name & " " & serial
        End Function

        ''' <summary>
        ''' Groups of states: Offline and every Connect*Error state enable Start and hide Stop.
        ''' Connecting marks Start as Busy, and Disconnecting marks Stop as Busy.
        ''' Preparing4Measurement enables Stop with the connecting icon and is not online. All
        ''' remaining states, including the Disconnect* states, are treated as connected and online
        ''' with Stop enabled.
        ''' </summary>
        Private Sub BuildUiStateMap()
            _uiStateMap = New Dictionary(Of YukonState, UiState) From {
                    {YukonState.Offline, New UiState(StartConnectionState.Enabled, StopConnectionState.NotAvailable, ConnectionIconState.Offline, isOnline:=False)},
                    {YukonState.Online, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.Ready, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.Connecting, New UiState(StartConnectionState.Busy, StopConnectionState.NotAvailable, ConnectionIconState.Connecting, isOnline:=False)},
                    {YukonState.Disconnecting, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Busy, ConnectionIconState.Disconnecting, isOnline:=False)},
                    {YukonState.Preparing4Measurement, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connecting, isOnline:=False)},
                    {YukonState.LiveView, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.MeasurementInterval, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.MeasurementIntervalLiveView, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.MeasurementIntervalStoppingLiveView, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.WaitingForStartLiveView, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.CableCalibrationLiveView, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.ActivityRunning, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.ActivityRunningCancelling, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.ActivityRunningError, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.ActivityRunningStep, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.ConnectErrorInitConnection, New UiState(StartConnectionState.Enabled, StopConnectionState.NotAvailable, ConnectionIconState.OfflineError, isOnline:=False)},
                    {YukonState.ConnectErrorIdentify, New UiState(StartConnectionState.Enabled, StopConnectionState.NotAvailable, ConnectionIconState.OfflineError, isOnline:=False)},
                    {YukonState.ConnectErrorCheckCompatibility, New UiState(StartConnectionState.Enabled, StopConnectionState.NotAvailable, ConnectionIconState.OfflineError, isOnline:=False)},
                    {YukonState.ConnectErrorSoftwareUpdateError, New UiState(StartConnectionState.Enabled, StopConnectionState.NotAvailable, ConnectionIconState.OfflineError, isOnline:=False)},
                    {YukonState.ConnectCriticalError, New UiState(StartConnectionState.Enabled, StopConnectionState.NotAvailable, ConnectionIconState.OfflineError, isOnline:=False)},
                    {YukonState.ConnectCriticalErrorDeviceNotSupported, New UiState(StartConnectionState.Enabled, StopConnectionState.NotAvailable, ConnectionIconState.OfflineError, isOnline:=False)},
                    {YukonState.ConnectCriticalErrorConnectionUnstable, New UiState(StartConnectionState.Enabled, StopConnectionState.NotAvailable, ConnectionIconState.OfflineError, isOnline:=False)},
                    {YukonState.ConnectCriticalErrorBootLoaderUpdateFailed, New UiState(StartConnectionState.Enabled, StopConnectionState.NotAvailable, ConnectionIconState.OfflineError, isOnline:=False)},
                    {YukonState.ConnectCriticalErrorBootLoaderStuck, New UiState(StartConnectionState.Enabled, StopConnectionState.NotAvailable, ConnectionIconState.OfflineError, isOnline:=False)},
                    {YukonState.ConnectCriticalErrorCheckReconnectError, New UiState(StartConnectionState.Enabled, StopConnectionState.NotAvailable, ConnectionIconState.OfflineError, isOnline:=False)},
                    {YukonState.DisconnectError, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.DisconnectSuccessful, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.DisconnectCriticalError, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.DisconnectCriticalErrorFindingAttempt, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.DisconnectCriticalErrorAttemptToReconnect, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusyResettingHardware, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusyResetDevice, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusyResetDeviceIsChecking, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusyResetDeviceErrorCritical, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusyResetDeviceSuccessful, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusySelectAccessPoint, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusySelectAccessPointSendingRequest, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusySelectAccessPointCheckingConnection, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusySelectInternalAccessPointError, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusySelectInternalAccessPointSuccessful, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusySwitchAccessPoint, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusySwitchAccessPointDisconnecting, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusySwitchAccessPointDetecting, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusySwitchAccessPointConfiguring, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusySwitchAccessPointError, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusySwitchAccessPointToWifiDirectInProgress, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusySwitchAccessPointToWifiDirectError, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusyChangeSelectedInterface, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusyChangeSelectedInterfaceDisconnecting, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusyChangeSelectedInterfaceApplyingSettings, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusyChangeSelectedInterfaceConnecting, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusyChangeSelectedInterfaceCheckingConnection, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.BusyChangeSelectedInterfaceFailed, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)},
                    {YukonState.DialogShown, New UiState(StartConnectionState.NotAvailable, StopConnectionState.Enabled, ConnectionIconState.Connected, isOnline:=True)}
                }
        End Sub

        ''' <summary>
        ''' The USB entry looks for a Digitizer SensorID item, while the WifiAccessPoint entry looks
        ''' for a System Serial item. Both triples use the AccuGoldUsbDevice device type.
        ''' </summary>
        Private Sub BuildConnectionDeviceInfoMap()
            _connectionDeviceInfoMap = New Dictionary(Of ConnectionInterfaceType, ConnectionDeviceInfo) From {
                {ConnectionInterfaceType.USB, New ConnectionDeviceInfo("Digitizer", New MeasurementItemIdentifierTriple(ItemTypes.SensorID, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice))},
                {ConnectionInterfaceType.WifiAccessPoint, New ConnectionDeviceInfo("T3 Pro", New MeasurementItemIdentifierTriple(ItemTypes.Serial, Sensors.System, DeviceTypes.AccuGoldUsbDevice))}
            }
        End Sub

        ''' <summary>
        ''' A state missing from the map falls back to the same values as Offline, so an unlisted
        ''' state still leaves Start usable. Each property raises PropertyChanged even when its
        ''' value is unchanged.
        ''' </summary>
        Public Sub SetUiState(state As YukonState)
            Dim currentUiState = New UiState(StartConnectionState.Enabled, StopConnectionState.NotAvailable, ConnectionIconState.Offline, isOnline:=False)

            If _uiStateMap.ContainsKey(state) Then
                currentUiState = _uiStateMap(state)
            End If

            StartConnectionState = currentUiState.StartConnectionState
            StopConnectionState = currentUiState.StopConnectionState
            ConnectionIconState = currentUiState.ConnectionIconState
            IsOnline = currentUiState.IsOnline
            ' Only the Start command is asked to re-query here. The Stop command's CanExecute is
            ' not refreshed by this method.
            StartConnectionCommand.RaiseCanExecuteChanged()
        End Sub

        Private Sub SetUiStateText(state As YukonState)
            ' Status text comes from a separate factory map, not from _uiStateMap. There is no
            ' ContainsKey fallback here as there is in SetUiState, so each state passed in is
            ' expected to have an entry there.
            StateText = KlondikeUiStateMapFactory.Default.Item(state).StateText
        End Sub

        ''' <summary>
        ''' Removes the handlers registered in the constructor before the base cleanup runs.
        ''' </summary>
        Public Overrides Sub Cleanup()
            MessengerInstance.Unregister(Of YukonStateChangedMessage)(Me, AddressOf OnYukonStateChangedMessage)
            MessengerInstance.Unregister(Of YukonDeviceInfoChangedMessage)(Me, AddressOf OnYukonDeviceInfoChangedMessage)
            MessengerInstance.Unregister(Of SwitchConnectionInterfaceMessage)(Me, AddressOf OnSwitchConnectionInterfaceMessage)
            MessengerInstance.Unregister(Of CloseMeasuringSettingsDialogMessage)(Me, Sub() ResetSelectedConnection())
            MessengerInstance.Unregister(Of CloseConnectionManagementDialogMessage)(Me, Sub() ResetSelectedConnection())

            MyBase.Cleanup()
        End Sub

        ''' <summary>
        ''' An immutable set of the four display values that SetUiState copies onto the bound
        ''' properties together.
        ''' </summary>
        Private Class UiState
            Public ReadOnly Property StartConnectionState As StartConnectionState
            Public ReadOnly Property StopConnectionState As StopConnectionState
            Public ReadOnly Property ConnectionIconState As ConnectionIconState
            Public ReadOnly Property IsOnline As Boolean

            Public Sub New(startConnectionState As StartConnectionState, stopConnectionState As StopConnectionState,
                           connectionIconState As ConnectionIconState, isOnline As Boolean)
                Me.StartConnectionState = startConnectionState
                Me.StopConnectionState = stopConnectionState
                Me.ConnectionIconState = connectionIconState
                Me.IsOnline = isOnline
            End Sub
        End Class

        ''' <summary>
        ''' Pairs the name shown for an interface with the triple that identifies the item carrying
        ''' its serial in device info messages.
        ''' </summary>
        Private Class ConnectionDeviceInfo
            Public ReadOnly Property Name As String
            Public ReadOnly Property SerialIdentifier As MeasurementItemIdentifierTriple

            Public Sub New(name As String, serialIdentifier As MeasurementItemIdentifierTriple)
                Me.Name = name
                Me.SerialIdentifier = serialIdentifier
            End Sub
        End Class
    End Class
End Namespace
