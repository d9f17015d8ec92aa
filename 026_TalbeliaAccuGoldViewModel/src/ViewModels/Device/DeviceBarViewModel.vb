' Mirrors the state of one measurement device into bindable connection and device status
' properties, and lets the user or other view models open and close the device connection. The
' constructor registers messenger handlers, creates the two commands, takes a first snapshot of
' the device state and subscribes to device events. Each device event works out ConnectionState
' and DeviceState again from Device.DeviceState, broadcasts the result over the messenger, and
' plays a sound chosen from the new and previous device status. Opening and closing run on
' thread-pool tasks, while a close request from the messenger blocks its sender by polling the
' state.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Device
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Settings
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Helpers.Audio

Namespace ViewModels.Device

    ''' <summary>
    ''' Abstract base: a derived class supplies DeviceSettingsViewModel and can reach the device
    ''' through the protected Device property.
    ''' </summary>
    Public MustInherit Class DeviceBarViewModel
        Inherits ViewModelBase

#Region "Member Variables"

        Private Shared ReadOnly _log As New Logger("Talbelia.AccuGold.ViewModels.Device.DeviceBarViewModel")

        ''' <summary> Contains the ConnectionStatus. </summary>
        Private _connectionState As ConnectionStatus
        ''' <summary> Contains the DeviceStatus. </summary>
        Private _deviceState As DeviceStatus
        ''' <summary> Contains the current error message of the device. </summary>
        Private _deviceErrorMessage As String

        ''' <summary>
        ''' Set to Nothing by the close-application task and by Cleanup. After that, Device returns
        ''' Nothing, and the refresh methods read its state through "?." so they still run.
        ''' </summary>
        Private _device As MeasurementDevice
        Private ReadOnly _audioPlayer As IPlayMeasurementSounds

        ''' <summary>
        ''' Status seen by the previous PlaySound call. It lets a change to Init be told apart as
        ''' the end of a measurement or as the finish of a connect.
        ''' </summary>
        Private _lastDeviceState As DeviceStatus
        ''' <summary>
        ''' Reset by OnDisconnect and set by DisconnectAsync when CloseConnection throws. It is the
        ''' second exit condition of AwaitOfflineState and is written from a background task.
        ''' </summary>
        Private _disconnectFailed As Boolean

        ''' <summary>
        ''' Both commands are assigned only outside design mode, so in the designer they stay
        ''' Nothing.
        ''' </summary>
        Private ReadOnly _connectCommand As RelayCommand
        Private ReadOnly _disconnectCommand As RelayCommand

#End Region

#Region "Properties"

        ''' <summary> Contains the ConnectionStatus. </summary>
        Public Property ConnectionState As ConnectionStatus
            Get
                Return _connectionState
            End Get
            Protected Set
                ' IsConnected is derived from this value, so both change notifications are raised.
                ' The setter can run on a task thread when called from ConnectAsync or
                ' DisconnectAsync.
                _connectionState = Value
                RaisePropertyChanged(NameOf(ConnectionState))
                RaisePropertyChanged(NameOf(IsConnected))
                _log.Info(Value.ToString())
            End Set
        End Property

        Public ReadOnly Property IsConnected As Boolean
            Get
                ' Every status except Offline counts as connected. For example, Init while the
                ' device is still opening gives True.
                Return ConnectionState <> ConnectionStatus.Offline
            End Get
        End Property

        ''' <summary> Contains the DeviceStatus. </summary>
        Public Property DeviceState As DeviceStatus
            Get
                Return _deviceState
            End Get
            Protected Set
                ' DeviceStateText and IsStabilizing are computed from this value, so their
                ' notifications are raised together with it.
                _deviceState = Value
                RaisePropertyChanged(NameOf(DeviceState))
                RaisePropertyChanged(NameOf(DeviceStateText))
                RaisePropertyChanged(NameOf(IsStabilizing))
                _log.Info(Value.ToString())
            End Set
        End Property

        Public ReadOnly Property IsStabilizing As Boolean
            Get
                Return DeviceState = DeviceStatus.ZeroStabilize
            End Get
        End Property

        Public ReadOnly Property DeviceStateText As String
            Get
                ' Each known DeviceStatus maps to a localized resource string. Any value not
                ' tested below falls through to an empty string.
                If DeviceState = DeviceStatus.Undefined Then
                    Return My.Resources.ViewModelResources.DeviceState_Undefined
                End If

                If DeviceState = DeviceStatus.Error Then
                    Return My.Resources.ViewModelResources.DeviceState_Error
                End If

                If DeviceState = DeviceStatus.Connecting Then
                    Return My.Resources.ViewModelResources.DeviceState_Connecting
                End If

                If DeviceState = DeviceStatus.Offline Then
                    Return My.Resources.ViewModelResources.DeviceState_Offline
                End If

                If DeviceState = DeviceStatus.Init Then
                    Return My.Resources.ViewModelResources.DeviceState_Init
                End If

                If DeviceState = DeviceStatus.ZeroInit Then
                    Return My.Resources.ViewModelResources.DeviceState_ZeroInit
                End If

                If DeviceState = DeviceStatus.ZeroRefine Then
                    Return My.Resources.ViewModelResources.DeviceState_ZeroRefine
                End If

                If DeviceState = DeviceStatus.ZeroStabilize Then
                    Return My.Resources.ViewModelResources.DeviceState_ZeroStabilize
                End If

                If DeviceState = DeviceStatus.Measurement Then
                    Return My.Resources.ViewModelResources.DeviceState_Measuring
                End If

                If DeviceState = DeviceStatus.Paused Then
                    Return My.Resources.ViewModelResources.DeviceState_Paused
                End If

                Return String.Empty
            End Get
        End Property

        ''' <summary> Contains the current error message of the device. </summary>
        Public Property DeviceErrorMessage As String
            Get
                Return _deviceErrorMessage
            End Get
            Protected Set
                _deviceErrorMessage = Value
                RaisePropertyChanged(NameOf(DeviceErrorMessage))
            End Set
        End Property

        Public ReadOnly Property ConnectCommand As RelayCommand
            Get
                Return _connectCommand
            End Get
        End Property

        Public ReadOnly Property DisconnectCommand As RelayCommand
            Get
                Return _disconnectCommand
            End Get
        End Property

        Public MustOverride ReadOnly Property DeviceSettingsViewModel As DeviceSettingsViewModelBase

#End Region

#Region "CTOR"

        Protected ReadOnly Property Device As MeasurementDevice
            Get
                Return _device
            End Get
        End Property

        ''' <summary>
        ''' Both arguments are required. The messenger is handed to the base class and is then used
        ''' as MessengerInstance by every send and register call here.
        ''' </summary>
        Protected Sub New(device As MeasurementDevice, audioPlayer As IPlayMeasurementSounds, ByVal Messenger As IMessenger)
            MyBase.New(Messenger)
            If device Is Nothing Then Throw New ArgumentNullException(NameOf(device))
            If audioPlayer Is Nothing Then Throw New ArgumentNullException(NameOf(audioPlayer))

            _audioPlayer = audioPlayer
            _device = device

            ' In the designer no messaging, commands or device events are set up, so the status
            ' properties keep their default values.
            If Not IsInDesignMode Then

                InitMessaging()
                _connectCommand = New Tracking.TrackingRelayCommand(AddressOf OnConnect, NameOf(DeviceBarViewModel), "ConnectUSB")
                _disconnectCommand = New Tracking.TrackingRelayCommand(AddressOf OnDisconnect, NameOf(DeviceBarViewModel), "DisconnectUSB")

                ' The first snapshot is taken before the event handlers are attached and without
                ' calling PlaySound. So the first real event compares against _lastDeviceState
                ' still at its default value.
                RefreshConnectionStatus()
                RefreshDeviceStatus()

                ' Handlers go on last, after the commands and status are ready, so an event cannot
                ' arrive before the initial refresh.
                AddDeviceEventHandler(device)
            End If
        End Sub
#End Region

#Region "Messenger"

        Private Sub AddDeviceEventHandler(newDevice As MeasurementDevice)
            AddHandler newDevice.ConnectionStateChanged, AddressOf OnDeviceConnectionStateChanged
            AddHandler newDevice.CurrentMeasurementRenewed, AddressOf OnDeviceCurrentMeasurementRenewed
            AddHandler newDevice.DeviceStateChanged, AddressOf OnDeviceStateChanged
        End Sub

        ''' <summary>
        ''' Must receive the same instance that was passed to AddDeviceEventHandler, otherwise the
        ''' handlers stay attached; Cleanup passes Device for this reason.
        ''' </summary>
        Private Sub RemoveDeviceEventHandler(newDevice As MeasurementDevice)
            RemoveHandler newDevice.ConnectionStateChanged, AddressOf OnDeviceConnectionStateChanged
            RemoveHandler newDevice.CurrentMeasurementRenewed, AddressOf OnDeviceCurrentMeasurementRenewed
            RemoveHandler newDevice.DeviceStateChanged, AddressOf OnDeviceStateChanged
        End Sub

        Private Sub InitMessaging()
            MessengerInstance.Register(Of CloseApplicationMessage)(Me, AddressOf OnCloseApplication)
            MessengerInstance.Register(Of RequestCloseDeviceConnectionMessage)(Me, AddressOf OnRequestCloseDeviceConnectionMessage)
            MessengerInstance.Register(Of RequestOpenDeviceConnectionMessage)(Me, AddressOf OnRequestOpenDeviceConnectionMessage)
        End Sub

        ''' <summary>
        ''' The device is disposed on a background task and any exception is swallowed. Later
        ''' refreshes then see a Nothing device: ConnectionState becomes Online and DeviceState is
        ''' left unchanged.
        ''' </summary>
        Private Sub OnCloseApplication(msg As CloseApplicationMessage)
            _log.Debug("DeviceViewModel Received CloseApp Message")

            Task.Run(Sub()
                         Try
                             If Device IsNot Nothing Then
                                 Device.Dispose()
                                 _device = Nothing
                             End If
                         Catch e As System.Exception
                         End Try
                     End Sub)
        End Sub

        ''' <summary>
        ''' Runs on the thread that sent the message and blocks it through both polling loops. First
        ''' it waits until Init has passed, then it waits for Offline or a failed close.
        ''' </summary>
        Private Sub OnRequestCloseDeviceConnectionMessage(msg As RequestCloseDeviceConnectionMessage)
            _log.Info("Enter")
            AwaitStateWhereDisconnectIsAllowed()
            OnDisconnect()
            ' OnDisconnect only queues the close on a background task, so this second wait makes
            ' the request return only once the state has reached Offline or the close has thrown.
            AwaitOfflineState()
            _log.Info("Exit")
        End Sub

        ''' <summary>
        ''' Polls every 300 ms with no upper limit. The logged time is the loop count times 300, so
        ''' four loops are reported as 1200ms.
        ''' </summary>
        Private Sub AwaitOfflineState()
            Dim waitingFor = 0
            While ConnectionState <> ConnectionStatus.Offline AndAlso Not _disconnectFailed
                _log.Info($"Current State '{ConnectionState}' - Awaiting offline state...")
                System.Threading.Thread.Sleep(300)
                waitingFor += 1
            End While
            If waitingFor > 0 Then
                _log.Info($"Offline after a total wait time of {waitingFor * 300}ms")
            End If
        End Sub

        ''' <summary>
        ''' Only Init delays the disconnect. Offline, Online and Measuring let it go ahead at once.
        ''' </summary>
        Private Sub AwaitStateWhereDisconnectIsAllowed()
            Dim waitingFor = 0
            While ConnectionState = ConnectionStatus.Init
                _log.Info($"Current State '{ConnectionState}' - Awaiting state, where disonnect is allowed...")
                System.Threading.Thread.Sleep(300)
                waitingFor += 1
            End While
            If waitingFor > 0 Then
                _log.Info($"Disconnect triggered after a total wait time of {waitingFor * 300}ms")
            End If
        End Sub

        Private Sub OnRequestOpenDeviceConnectionMessage(msg As RequestOpenDeviceConnectionMessage)
            OnConnect()
        End Sub

        ''' <summary>
        ''' The connection starts only when some recipient of GetTrialModeMessage invokes the
        ''' callback. If none does, OnConnect has no effect.
        ''' </summary>
        Private Sub OnConnect()
            _log.Log(LogLevel.Trace, "Enter")
            MessengerInstance.Send(New GetTrialModeMessage(Sub(trialMode) StartConnection(trialMode)))
        End Sub

        Private Sub StartConnection(trialMode As TrialMode)
            ' Blocks only when the trial is active and no measurements remain. An active trial
            ' with 3 remaining, or an inactive trial with 0, goes on to connect.
            If (trialMode.IsTrialModeActive AndAlso trialMode.MeasurementsRemainingCount = 0) Then
                Dim toast As New Toast.ToastTrialModeExpired(MessengerInstance)
                MessengerInstance.Send(New ShowToastMessage(toast))
                Return
            End If
            ' OpenConnection runs on a thread-pool task so the caller is not blocked. Any
            ' exception from it is logged and shown as a device error.
            Task.Run(Sub() ConnectAsync())
        End Sub


        ''' <summary>
        ''' Runs on the task started by StartConnection. On failure it reads ConnectionState from
        ''' the device again, but sets DeviceState to Error directly instead of calling
        ''' RefreshDeviceStatus. It puts the exception text in DeviceErrorMessage and plays no
        ''' sound.
        ''' </summary>
        Private Sub ConnectAsync()
            Try
                Device.OpenConnection()
            Catch e As System.Exception
                _log.Info($"OpenConnection failed: {e.Message}")
                RefreshConnectionStatus()
                DeviceState = DeviceStatus.Error
                DeviceErrorMessage = e.Message
            End Try
        End Sub

        Private Sub OnDisconnect()
            ' Cleared before the task is queued so that a failure flag left by an earlier
            ' disconnect cannot end the next AwaitOfflineState at once.
            _disconnectFailed = False
            Task.Run(Sub() DisconnectAsync())
        End Sub

        Private Sub DisconnectAsync()
            Try
                ' CloseConnection is attempted only while a connection is open, and any exception
                ' is logged and ends the wait for Offline.
                If Device.ConnectionIsOpen Then
                    Device.CloseConnection()
                    ' ConnectionState is read again right after the close. PlaySound only reads
                    ' _deviceState, which this path does not update, so the sound matches whatever
                    ' status was last stored.
                    RefreshConnectionStatus()
                    PlaySound()
                End If
            Catch e As System.Exception
                _log.Info($"CloseConnection failed: {e.Message}")
                RefreshConnectionStatus()
                DeviceErrorMessage = e.Message
                _disconnectFailed = True
            End Try
        End Sub

        ''' <summary>
        ''' Maps the framework DeviceState onto ConnectionStatus. Every branch sends
        ''' DeviceIsMeasuringMessage, which is True only for OpenMeasure, followed by
        ''' DeviceConnectionStateChangedMessage.
        ''' </summary>
        Private Sub RefreshConnectionStatus()
            ' With a Nothing device, each comparison below gives Nothing, which If treats as
            ' False, so the method ends in the Online branch. OpenStayActive and OpenMeasurePaused
            ' also reach that branch, so OpenMeasurePaused gives Online with measuring False.
            Dim currentDeviceState As DeviceState? = Device?.DeviceState

            If currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.Closed OrElse
               currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.Error OrElse
               currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.Closing Then
                ' Closing and Error count as Offline just like Closed, so AwaitOfflineState can
                ' also end on a device error.
                ConnectionState = ConnectionStatus.Offline
                MessengerInstance.Send(New DeviceIsMeasuringMessage(False))
                MessengerInstance.Send(New DeviceConnectionStateChangedMessage(ConnectionState))
                Return
            End If

            If currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.Opening OrElse
               currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.OpenInit OrElse
               currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.OpenStandby OrElse
               currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.Open Then
                ' Open is included here, so a device that is open but not measuring is reported as
                ' Init. This keeps AwaitStateWhereDisconnectIsAllowed waiting.
                ConnectionState = ConnectionStatus.Init
                MessengerInstance.Send(New DeviceIsMeasuringMessage(False))
                MessengerInstance.Send(New DeviceConnectionStateChangedMessage(ConnectionState))
                Return
            End If

            If currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.OpenMeasure Then
                ConnectionState = ConnectionStatus.Measuring
                MessengerInstance.Send(New DeviceIsMeasuringMessage(True))
                MessengerInstance.Send(New DeviceConnectionStateChangedMessage(ConnectionState))
                Return
            End If

            ConnectionState = ConnectionStatus.Online
            MessengerInstance.Send(New DeviceIsMeasuringMessage(False))
            MessengerInstance.Send(New DeviceConnectionStateChangedMessage(ConnectionState))
        End Sub

        ''' <summary>
        ''' The error message is cleared first, so only the Error branch leaves a message behind.
        ''' </summary>
        Private Sub RefreshDeviceStatus()
            DeviceErrorMessage = String.Empty
            ' Values not listed below, including Nothing for a disposed device, leave DeviceState
            ' at its previous value.
            Dim currentDeviceState As DeviceState? = Device?.DeviceState
            ' Closed maps to Undefined rather than Offline, while Closing maps to Offline. So the
            ' Offline sound in PlaySound belongs to the closing step.
            If currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.Closed Then
                DeviceState = DeviceStatus.Undefined
                Return
            End If
            If currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.Closing Then
                DeviceState = DeviceStatus.Offline
                Return
            End If
            If currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.Opening Then
                DeviceState = DeviceStatus.Connecting
                Return
            End If
            If currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.OpenInit Then
                DeviceState = DeviceStatus.Init
                Return
            End If
            If currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.OpenStandby Then
                DeviceState = DeviceStatus.ZeroInit
                Return
            End If
            If currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.OpenStayActive Then
                DeviceState = DeviceStatus.ZeroRefine
                Return
            End If
            If currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.Open Then
                DeviceState = DeviceStatus.ZeroStabilize
                Return
            End If
            If currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.OpenMeasure Then
                DeviceState = DeviceStatus.Measurement
                Return
            End If
            If currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.OpenMeasurePaused Then
                DeviceState = DeviceStatus.Paused
                Return
            End If
            If currentDeviceState = Obdedex.MeasurementFramework.Device.DeviceState.Error Then
                DeviceState = DeviceStatus.Error
                ' The error text comes from the device itself here, whereas ConnectAsync and
                ' DisconnectAsync use the exception message.
                DeviceErrorMessage = Device.ErrorText
            End If
        End Sub

        Private Sub OnDeviceConnectionStateChanged(sender As Object, e As DeviceConnectionStateChangedEventArgs)
            ' Both device events take this same path. RefreshDeviceStatus must run before
            ' PlaySound because PlaySound reads the newly stored _deviceState.
            RefreshConnectionStatus()
            RefreshDeviceStatus()
            PlaySound()
        End Sub

        Private Sub OnDeviceCurrentMeasurementRenewed(sender As Object, e As EventArgs)
            _log.Debug("DeviceViewModel: CurrentMeasurementRenewed sended")
            ' Forwards the device's current measurement to messenger listeners without changing
            ' any status here.
            MessengerInstance.Send(New Messages.Measurement.CurrentMeasurementRenewed(Device.CurrentMeasurement))
        End Sub

        Private Sub OnDeviceStateChanged(sender As Object, e As DeviceStateChangedEventArgs)
            RefreshConnectionStatus()
            RefreshDeviceStatus()
            PlaySound()
        End Sub

#End Region

#Region "Audio Feedback"

        ''' <summary>
        ''' The first matching branch wins, and Error is tested first. Init plays the ended sound
        ''' after Measurement and the connected sound after Connecting, but no sound after any other
        ''' status. Repeated events with the same status play the same sound again: two Measurement
        ''' events give two start sounds.
        ''' </summary>
        Private Sub PlaySound()
            If _deviceState = DeviceStatus.Error Then
                _audioPlayer.PlayErrorSound()
            ElseIf _deviceState = DeviceStatus.Measurement Then
                _audioPlayer.PlayMeasurementStartedSound()
            ElseIf _deviceState = DeviceStatus.Init AndAlso _lastDeviceState = DeviceStatus.Measurement Then
                _audioPlayer.PlayMeasurementEndedSound()
            ElseIf _deviceState = DeviceStatus.ZeroStabilize Then
                _audioPlayer.PlayConnectedSound()
            ElseIf _deviceState = DeviceStatus.ZeroRefine Then
                _audioPlayer.PlayMeasurementReadySound()
            ElseIf _deviceState = DeviceStatus.Init AndAlso _lastDeviceState = DeviceStatus.Connecting Then
                _audioPlayer.PlayConnectedSound()
            ElseIf _deviceState = DeviceStatus.Offline Then
                _audioPlayer.PlayConnectedSound()
            End If

            ' The status is stored even when no sound was played, so Init after Paused stays
            ' silent.
            _lastDeviceState = _deviceState
        End Sub

#End Region

#Region "IDisposable Support"

        ''' <summary> Cleans up the ViewModel. This should be called, before the last refereence out of scope. </summary>
        Public Overrides Sub Cleanup()
            ' The handlers are removed before the device is disposed and _device is cleared, so
            ' the same instance is passed to RemoveDeviceEventHandler.
            RemoveDeviceEventHandler(Device)
            _device.Dispose()
            _device = Nothing
            If _audioPlayer IsNot Nothing Then
                _audioPlayer.Dispose()
            End If
            MyBase.Cleanup()
        End Sub

#End Region

    End Class

End Namespace
