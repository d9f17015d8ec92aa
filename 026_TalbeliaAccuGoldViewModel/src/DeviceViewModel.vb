' Wraps one AccuGold device for WPF binding. It turns device events into bindable connect and
' disconnect flags, a mapped UI state with message text, and a sorted list of multi-sensor
' calibrations. Connect and disconnect run on thread-pool tasks. Device events are re-dispatched
' to the UI dispatcher before the flags and state are refreshed. Each State assignment also drives
' an audio player shared by all instances, which is disposed when CanConnect turns true. The
' constructor needs a non-null device, and a messenger close request follows the same guarded path
' as the toggle command.
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Device
Imports GalaSoft.MvvmLight.Messaging
Imports GalaSoft.MvvmLight.Command
Imports Obdedex.MeasurementFramework
Imports System.ComponentModel
Imports System.Windows.Input
Imports System.Windows.Threading
Imports Talbelia.Devices
Imports Talbelia.AccuGold.ViewModel.My.Resources

Public NotInheritable Class DeviceViewModel
    Inherits GalaSoft.MvvmLight.ViewModelBase


    ''' <summary>
    ''' Property names passed to RaisePropertyChanged; DevicePropertyChanged also compares two of
    ''' them against names raised by the device.
    ''' </summary>
    Public Const MultiMultiSensorCalibrationsPN As String = "MultiMultiSensorCalibrations"
    Public Const SelectedMultiSensorCalibrationPN As String = "SelectedMultiSensorCalibration"
    Public Const CanChangeSelectedMultiSensorCalibrationPN As String = "CanChangeSelectedMultiSensorCalibration"
    Public Const IsMultiSensorCalibrationVisiblePN As String = "IsMultiSensorCalibrationVisible"

    Public Const CanConnectPN As String = "CanConnect"
    Public Const CanDisconnectPN As String = "CanDisconnect"
    Public Const StatePN As String = "State"
    Public Const IsConnectCommandVisiblePN As String = "IsConnectCommandVisible"
    Public Const IsDisconnectCommandVisiblePN As String = "IsDisconnectCommandVisible"
    Public Const StabilizationCountDownSecondsPN As String = "StabilizationCountDownSeconds"

    Private Shared ReadOnly Log As Logger = New Logger

    ''' <summary>
    ''' WithEvents lets the Handles clauses below subscribe to the device's ConnectionStateChanged,
    ''' DeviceStateChanged and PropertyChanged events; the field is assigned only in the
    ''' constructor.
    ''' </summary>
    Private WithEvents _device As AccuGoldDeviceBase
    Private _canConnect As Boolean
    Private _isConnectCommandVisible As Boolean
    Private _state As DeviceUIState
    Private ReadOnly _connectCommand As RelayCommand
    Private ReadOnly _disconnectCommand As RelayCommand
    Private ReadOnly _toggleConnectionCommad As RelayCommand 'opens or closes the connection

    Private ReadOnly _skipStabilizationCommand As RelayCommand

    'Einen Sensor auswählen
    Private ReadOnly _multiSensorCalibrations As New List(Of MultisensorCalibrationAndCorrection)
    ''' <summary>
    ''' Mirrors the device's selected calibration and is compared by reference, so assigning the
    ''' same instance again does not write back to the device.
    ''' </summary>
    Private _selectedMultiSensorCalibration As MultisensorCalibrationAndCorrection
    Private _canChangeSelectedMultiSensorCalibration As Boolean
    Private _isMultiSensorCalibrationVisible As Boolean

    'Settings
    Private ReadOnly _deviceSettingsViewModel As DeviceSettingsViewModel

    ''' <summary>
    ''' One player is shared by every instance and created lazily by PlaySound, so a reset in one
    ''' view model also stops sound started by another.
    ''' </summary>
    Private Shared _soundManager As AudioPlayer
    Public ReadOnly Property Device As MeasurementDevice
        Get
            Return _device
        End Get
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

    Public ReadOnly Property ToggleConnectionCommand As RelayCommand
        Get
            Return _toggleConnectionCommad
        End Get
    End Property


    Public ReadOnly Property SkipStabilizationCommand As RelayCommand
        Get
            Return _skipStabilizationCommand
        End Get
    End Property

    ''' <summary>
    ''' The setter raises both names because CanDisconnect is derived as the inverse, then forces a
    ''' command requery so buttons bound to ConnectCommand and DisconnectCommand update their
    ''' enabled state.
    ''' </summary>
    Public Property CanConnect() As Boolean
        Get
            Return _canConnect
        End Get
        Private Set(value As Boolean)
            If Not (value = _canConnect) Then
                _canConnect = value
                RaisePropertyChanged(CanConnectPN)
                RaisePropertyChanged(CanDisconnectPN)
                ForceCommandInvalidation()
            End If
        End Set
    End Property
    Public ReadOnly Property CanDisconnect() As Boolean
        Get
            Return Not _canConnect
        End Get
    End Property

    ''' <summary>
    ''' IsDisconnectCommandVisible is the inverse of this flag, so both names are raised when it
    ''' changes.
    ''' </summary>
    Public Property IsConnectCommandVisible() As Boolean
        Get
            Return _isConnectCommandVisible
        End Get
        Set(value As Boolean)
            If Not (value = _isConnectCommandVisible) Then
                _isConnectCommandVisible = value
                RaisePropertyChanged(IsConnectCommandVisiblePN)
                RaisePropertyChanged(IsDisconnectCommandVisiblePN)
            End If
        End Set
    End Property
    Public ReadOnly Property IsDisconnectCommandVisible() As Boolean
        Get
            Return Not _isConnectCommandVisible
        End Get
    End Property


    ''' <summary>
    ''' There is no equality check, so every assignment raises a change and calls PlaySound, even
    ''' for a repeated state.
    ''' </summary>
    Public Property State() As DeviceUIState
        Get
            Return _state
        End Get
        Private Set(value As DeviceUIState)
            _state = value
            RaisePropertyChanged(StatePN)

            PlaySound(value)
        End Set
    End Property

    ''' <summary>
    ''' The same list instance is always returned; OnMultiSensorCalibrationsChanged refills it in
    ''' place and then raises a change itself, because a List gives no notification of its own.
    ''' </summary>
    Public ReadOnly Property MultiSensorCalibrations As List(Of MultisensorCalibrationAndCorrection)
        Get
            Return _multiSensorCalibrations
        End Get
    End Property

    ''' <summary>
    ''' The setter writes the choice through to the device. If the device then reports the same
    ''' instance back, the reference checks here and in
    ''' OnSelectedMultiSensorCalibrationChangedFromDevice stop the loop.
    ''' </summary>
    Public Property SelectedMultiSensorCalibration As MultisensorCalibrationAndCorrection
        Get
            Return _selectedMultiSensorCalibration
        End Get
        Set(value As MultisensorCalibrationAndCorrection)
            If Not ReferenceEquals(value, _selectedMultiSensorCalibration) Then
                _selectedMultiSensorCalibration = value
                _device.SelectedMultiSensorCalibration = value
                RaisePropertyChanged(SelectedMultiSensorCalibrationPN)
            End If
        End Set
    End Property

    Public Property CanChangeSelectedMultiSensorCalibration As Boolean
        Get
            Return _canChangeSelectedMultiSensorCalibration
        End Get
        Private Set(value As Boolean)
            _canChangeSelectedMultiSensorCalibration = value
            RaisePropertyChanged(CanChangeSelectedMultiSensorCalibrationPN)
        End Set
    End Property

    Public Property IsMultiSensorCalibrationVisible As Boolean
        Get
            Return _isMultiSensorCalibrationVisible
        End Get
        Private Set(value As Boolean)
            _isMultiSensorCalibrationVisible = value
            RaisePropertyChanged(IsMultiSensorCalibrationVisiblePN)
        End Set
    End Property

    Public ReadOnly Property DeviceSettingsViewModel As DeviceSettingsViewModel
        Get
            Return _deviceSettingsViewModel
        End Get
    End Property

    ''' <summary>
    ''' Reads the device on every call and formats it, for example 5 becomes "(5s)".
    ''' </summary>
    Public ReadOnly Property StabilizationCountDownSeconds As String
        Get
            Return "(" & _device.StabilizationCountDownSeconds & "s)"
        End Get
    End Property

    ''' <summary>
    ''' Registers for close requests, stores the device, builds the commands, and then derives the
    ''' initial flags and State from whatever state the device is already in.
    ''' </summary>
    Public Sub New(device As AccuGoldDeviceBase)
        If device Is Nothing Then
            Log.Warn("device parameter is null")
            Throw New ArgumentNullException(NameOf(device))
        Else

            InitMessaging()

            _device = device

            _connectCommand = New RelayCommand(AddressOf Connect,
                    Function() CanConnect)
            _disconnectCommand = New RelayCommand(AddressOf Disconnect,
                    Function() CanDisconnect)
            ' The toggle and skip commands have no CanExecute predicate; ToggleConnection checks
            ' the flags itself.
            _toggleConnectionCommad = New RelayCommand(AddressOf ToggleConnection)

            _skipStabilizationCommand = New RelayCommand(AddressOf OnSkipStabilization)

            _deviceSettingsViewModel = New DeviceSettingsViewModel

            RefreshConnectionStates()

            MapCurrentDeviceState()
        End If
    End Sub

    Private Sub InitMessaging()
        ' This instance is registered as the recipient; the close request goes through
        ' ToggleConnectionClose, so it is ignored while CanDisconnect is false.
        Messenger.Default.Register(Of Messages.RequestCloseConnectionMessage)(Me, AddressOf OnRequestCloseConnection)
    End Sub

    Private Sub OnRequestCloseConnection()
        ToggleConnectionClose()
    End Sub

    ''' <summary>
    ''' Undefined, Offline and ErrorState allow connecting. Connecting and Initializing keep the
    ''' connect button visible but disabled. Any other state, such as Measurement, shows the
    ''' disconnect button and enables disconnecting.
    ''' </summary>
    Private Sub RefreshConnectionStates()

        Select Case _device.DeviceState

            Case DeviceState.Undefined, DeviceState.Offline, DeviceState.ErrorState

                CanConnect = True
                IsConnectCommandVisible = True
            Case DeviceState.Connecting, DeviceState.Initializing

                CanConnect = False
                IsConnectCommandVisible = True
            Case Else

                IsConnectCommandVisible = False
                CanConnect = False
        End Select
    End Sub



    ''' <summary>
    ''' A new DeviceUIState is built on each call, and IsStabilizing is true exactly when the state
    ''' is ZeroStabilize, which PlaySound uses to start the looping sound.
    ''' </summary>
    Private Function MapDeviceState(newState As DeviceState) As DeviceUIState

        Dim deviceUIState = New DeviceUIState With {.DeviceState = newState}

        Dim message = GetMessage(newState)

        deviceUIState.Message = message
        deviceUIState.IsStabilizing = newState = DeviceState.ZeroStabilize

        Return deviceUIState
    End Function

    ''' <summary>
    ''' States not listed give an empty message; ErrorState uses the device's own error text instead
    ''' of a resource string.
    ''' </summary>
    Private Function GetMessage(newState As DeviceState) As String

        Dim message = ""

        Select Case newState

            Case DeviceState.Undefined : message = DeviceStrings.DeviceStateUndefined
            Case DeviceState.Offline : message = DeviceStrings.DeviceStateOffline
            Case DeviceState.Connecting : message = DeviceStrings.DeviceStateConnecting
            Case DeviceState.Initializing : message = DeviceStrings.DeviceStateInit
            Case DeviceState.ZeroInit : message = DeviceStrings.DeviceStateZeroInit
            Case DeviceState.ZeroRefine : message = DeviceStrings.DeviceStateZeroRefine
            Case DeviceState.ZeroStabilize : message = DeviceStrings.DeviceStateZeroStabilize
            Case DeviceState.Measurement : message = DeviceStrings.DeviceStateMeasurement
            Case DeviceState.Paused : message = DeviceStrings.DeviceStatePaused
            Case DeviceState.ErrorState : message = _device.ErrorText
        End Select

        Return message
    End Function

    ''' <summary>
    ''' Exceptions from mapping or from the State setter, including sound playback, are logged and
    ''' swallowed, so a dispatched device-event handler does not throw.
    ''' </summary>
    Private Sub MapCurrentDeviceState()
        Try
            If Not _device Is Nothing Then
                State = MapDeviceState(_device.DeviceState)
            End If
        Catch ex As Exception
            Log.WarnException("mapping failed", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Returns at once; OpenConnection runs on a thread-pool task, and the resulting flag and state
    ''' changes reach this view model through the device events.
    ''' </summary>
    Public Sub Connect()


        Task.Factory.StartNew(AddressOf ConnectAsync)
    End Sub

    ''' <summary>
    ''' Failures are only logged; this method does not refresh the flags itself.
    ''' </summary>
    Private Sub ConnectAsync()

        Try
            _device.OpenConnection()

        Catch ex As Exception
            Log.WarnException("Connection failed", ex)
        End Try

    End Sub


    Public Sub Disconnect()

        Task.Factory.StartNew(AddressOf DisconnectAsync)
    End Sub

    ''' <summary>
    ''' Unlike ConnectAsync, this refreshes the flags itself after closing, in addition to any
    ''' refresh driven by device events.
    ''' </summary>
    Private Sub DisconnectAsync()

        Try
            _device.CloseConnection()


            ' This runs on the worker task, not the UI thread, so the refresh is dispatched to the
            ' UI thread.
            Measurement.UIDispatcherLocator.DispatchOrNotAsync(Sub() RefreshConnectionStates(), DispatcherPriority.Normal)

        Catch ex As Exception
            Log.WarnException("close connecting failed", ex)
        End Try

    End Sub


    Private Sub ToggleConnection()

        ' The branch is chosen from the device's ConnectionIsOpen, but each branch is still gated
        ' by CanDisconnect or CanConnect, so a request the current flags disallow is dropped.
        If _device.ConnectionIsOpen Then
            ToggleConnectionClose()
        Else
            ToggleConnectionOpen()
        End If
    End Sub

    Private Sub ToggleConnectionClose()
        If CanDisconnect Then
            Disconnect()
        End If
    End Sub

    Private Sub ToggleConnectionOpen()
        If CanConnect Then
            Connect()
        End If
    End Sub

    Private Sub OnSkipStabilization()

        ' Asks the device to end zero stabilization early; the command is enabled in any state.
        _device.CancelStabilization()

    End Sub

    Private Sub DeviceConnectionStateChanged(sender As Object, e As DeviceConnectionStateChangedEventArgs) Handles _device.ConnectionStateChanged
        ' Refreshes only the connection flags, on the UI dispatcher, because the event can arrive
        ' on another thread.
        Measurement.UIDispatcherLocator.DispatchOrNotAsync(Sub() RefreshConnectionStates(), DispatcherPriority.Normal)
    End Sub


    Private Sub DeviceDeviceStateChanged(sender As Object, e As DeviceStateChangedEventArgs) Handles _device.DeviceStateChanged
        ' Both refreshes run in one dispatched action, with the flags first and then State, which
        ' also triggers the sound.
        Measurement.UIDispatcherLocator.DispatchOrNotAsync(
                            Sub()
                                RefreshConnectionStates()
                                MapCurrentDeviceState()
                            End Sub, DispatcherPriority.Normal)
    End Sub
    ''' <summary>
    ''' Does nothing in the designer. Otherwise it invokes synchronously on the UI dispatcher, so
    ''' the requery happens on the UI thread even when CanConnect changes elsewhere.
    ''' </summary>
    Private Sub ForceCommandInvalidation()
        If IsInDesignMode Then
            Exit Sub
        End If
        Measurement.UIDispatcherLocator.UIDispatcher.Invoke(Sub() CommandManager.InvalidateRequerySuggested())
    End Sub

    ''' <summary>
    ''' Only four device property names are handled, and all others are ignored.
    ''' </summary>
    Private Sub DevicePropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _device.PropertyChanged

        Select Case e.PropertyName

            ' The calibration list is refilled on the UI dispatcher; the other handlers run on the
            ' thread that raised PropertyChanged, without dispatching.
            Case NameOf(AccuGoldDeviceBase.MultiSensorCalibrations)
                Measurement.UIDispatcherLocator.DispatchOrNotAsync(Sub() OnMultiSensorCalibrationsChanged(), DispatcherPriority.Normal)

            ' Matched by the local constant, so this case fires only when the device raises
            ' exactly "SelectedMultiSensorCalibration".
            Case SelectedMultiSensorCalibrationPN

                OnSelectedMultiSensorCalibrationChangedFromDevice()

            Case NameOf(AccuGoldDeviceBase.CanChangeMultiSensorCalibration)
                OnCanChangeMultiSensorCalibrationFromDevice()
            Case StabilizationCountDownSecondsPN
                OnStablizationCountDownSecondsChanged()
        End Select
    End Sub

    Private Sub OnMultiSensorCalibrationsChanged()
        ' Copies the device list before sorting, so the device's own collection keeps its order.
        Dim freshCal = New List(Of MultisensorCalibrationAndCorrection)(_device.MultiSensorCalibrations)
        MultisensorCalibrationAndCorrectionSorter.Sort(freshCal)
        ' The selector is shown only for two or more calibrations; a single one, or none, hides
        ' it.
        IsMultiSensorCalibrationVisible = freshCal.Count > 1
        MultiSensorCalibrations.Clear()
        For Each s In freshCal
            MultiSensorCalibrations.Add(s)

        Next

        ' Raised with the name "MultiSensorCalibrations", matching this view model's property,
        ' because clearing and refilling the list raised nothing.
        RaisePropertyChanged(NameOf(AccuGoldDeviceBase.MultiSensorCalibrations))

    End Sub

    ''' <summary>
    ''' Goes through the property setter, which writes the value back to the device; the reference
    ''' check here and in the setter keeps that write-back from repeating.
    ''' </summary>
    Private Sub OnSelectedMultiSensorCalibrationChangedFromDevice()
        If Not ReferenceEquals(_selectedMultiSensorCalibration, _device.SelectedMultiSensorCalibration) Then
            SelectedMultiSensorCalibration = _device.SelectedMultiSensorCalibration
        End If
    End Sub

    ''' <summary>
    ''' The target setter has no equality check, so this raises a change on every device
    ''' notification.
    ''' </summary>
    Private Sub OnCanChangeMultiSensorCalibrationFromDevice()
        CanChangeSelectedMultiSensorCalibration = _device.CanChangeMultiSensorCalibration
    End Sub

    Private Sub OnStablizationCountDownSecondsChanged()
        RaisePropertyChanged(StabilizationCountDownSecondsPN)
    End Sub

    ''' <summary>
    ''' Creates the shared player on first use. A stabilizing ZeroStabilize state starts the looping
    ''' sound. Then ErrorState plays the error sound, Measurement plays the start sound, a message
    ''' of "Ready" plays the end sound, and Offline stops playback.
    ''' </summary>
    Private Overloads Shared Sub PlaySound(value As DeviceUIState)

        If _soundManager Is Nothing Then
            _soundManager = New AudioPlayer()
        End If

        If value.DeviceState = DeviceState.ZeroStabilize Then
            If value.IsStabilizing Then
                _soundManager.PlayLoopStabilizingSound()
            End If
            If Not value.IsStabilizing Then
                _soundManager.StopPlayingSound()
            End If
        End If

        If value.DeviceState = DeviceState.ErrorState Then
            _soundManager.PlayErrorSound()
        ElseIf value.DeviceState = DeviceState.Measurement Then
            _soundManager.PlayMeasurementStartedSound()
        ElseIf value.Message = "Ready" Then
            _soundManager.PlayMeasurementEndedSound()
        ElseIf value.DeviceState = DeviceState.Offline Then
            _soundManager.StopPlayingSound()
        ElseIf value.DeviceState = DeviceState.ErrorState Then
            _soundManager.StopPlayingSound()
        End If
    End Sub

    ''' <summary>
    ''' Any change that makes CanConnect true, such as a disconnect or an error state, disposes the
    ''' shared player, and the next PlaySound creates a new one.
    ''' </summary>
    Private Sub DeviceViewModelPropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = CanConnectPN AndAlso CanConnect = True Then
            DisposeSoundManager()
        End If
    End Sub

    Private Shared Sub DisposeSoundManager()

        If _soundManager IsNot Nothing Then
            _soundManager.Dispose()
            ' Clearing the field lets PlaySound's null check recreate the player instead of using
            ' a disposed one.
            _soundManager = Nothing
        End If
    End Sub

End Class
