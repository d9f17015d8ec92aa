' Builds the device-bar view model for a USB-attached device on top of the shared base bar view
' model. It adds a command that cancels the device's stabilization, copies the device's
' stabilization countdown into a bindable property, and tracks whether the window is in companion
' mode. The countdown arrives through the device's PropertyChanged event. Companion mode is first
' requested with GetWindowCompanionModeMessage and then kept current by
' WindowCompanionModeChangedMessage. In design mode the command, the settings and calibrations
' child view models and the device handler are not created, so their properties return Nothing.
' Cleanup detaches what the constructor attached, then cleans the settings child and the base.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers.Audio
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Settings
Imports Talbelia.Devices

Namespace ViewModels.Device
    Public Class DeviceBarUsbViewModel
        Inherits DeviceBarViewModel

        Private Shared ReadOnly _log As Obdedex.LogWrapper.Logger = New Obdedex.LogWrapper.Logger(GetType(DeviceBarUsbViewModel).FullName)

        ''' <summary>
        ''' Hides the base Device with a typed view of the same object. The constructor hands the
        ''' base exactly this device type, so the DirectCast matches what was passed in.
        ''' </summary>
        Protected Shadows ReadOnly Property Device As AccuGoldDeviceBase
            Get
                Return DirectCast(MyBase.Device, AccuGoldDeviceBase)
            End Get
        End Property

        Private ReadOnly _skipStabilizationCommand As RelayCommand
        Private ReadOnly _deviceSettingsViewModel As DeviceSettingsViewModelBase
        Private ReadOnly _calibrationsViewModel As UsbCalibrationsViewModel

        Sub New(device As AccuGoldDeviceBase, audioPlayer As IPlayMeasurementSounds, messenger As IMessenger)
            MyBase.New(device, audioPlayer, messenger)
            If Not IsInDesignMode Then
                ' The lambda defers the call, so Device is read when the command runs rather than
                ' when it is built.
                _skipStabilizationCommand = New TrackingRelayCommand(Sub() OnSkipStabilization(), "DeviceBarViewModel", "SkipStabilizing")
                _deviceSettingsViewModel = New DeviceSettingsUsbViewModel(device, messenger)
                _calibrationsViewModel = New UsbCalibrationsViewModel(device)

                ' Unlike the messenger registration below, this is skipped in design mode, so no
                ' countdown updates flow there.
                AddHandler device.PropertyChanged, AddressOf OnDevicePropertyChanged
            End If
            ' Registering before sending the request means a companion-mode change that arrives
            ' right after the initial answer is not missed. If nothing answers the request,
            ' IsInCompanionMode keeps its default False.
            MessengerInstance.Register(Of WindowCompanionModeChangedMessage)(Me, AddressOf OnWindowCompanionModeChangedMessage)
            'Request initial WindowCompanionMode
            MessengerInstance.Send(New GetWindowCompanionModeMessage(
                                        Sub(isSnapped As Boolean)
                                            IsInCompanionMode = isSnapped
                                        End Sub))
        End Sub

        Private Sub OnSkipStabilization()
            Device.CancelStabilization()
        End Sub

        Private Sub OnDevicePropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
            ' Only the countdown property is forwarded; every other device property change is
            ' ignored here.
            If e.PropertyName = NameOf(Device.StabilizationCountDownSeconds) Then
                UpdateStabilizationCountDown()
            End If
        End Sub

        Private Sub UpdateStabilizationCountDown()
            ' Reads the current device value rather than trusting the event args, so each
            ' notification copies whatever the device holds at that moment.
            Me.StabilizationCountdownSeconds = Device.StabilizationCountDownSeconds
        End Sub

        Public Overrides ReadOnly Property DeviceSettingsViewModel As DeviceSettingsViewModelBase
            Get
                Return _deviceSettingsViewModel
            End Get
        End Property

        ''' <summary>
        ''' Mirrors the constructor: the device handler and the message registration are removed
        ''' before the children and the base are cleaned up.
        ''' </summary>
        Public Overrides Sub Cleanup()
            RemoveHandler Device.PropertyChanged, AddressOf OnDevicePropertyChanged
            MessengerInstance.Unregister(Of WindowCompanionModeChangedMessage)(Me, AddressOf OnWindowCompanionModeChangedMessage)
            _deviceSettingsViewModel.Cleanup()
            MyBase.Cleanup()
        End Sub

        Private _isInCompanionMode As Boolean

        Public Property IsInCompanionMode As Boolean
            Get
                Return _isInCompanionMode
            End Get
            Set(value As Boolean)
                ' The guard avoids redundant notifications. Both properties are raised because
                ' IsNotInCompanionMode is derived from the same field and has no setter of its
                ' own.
                If _isInCompanionMode <> value Then
                    _isInCompanionMode = value
                    RaisePropertyChanged(NameOf(IsInCompanionMode))
                    RaisePropertyChanged(NameOf(IsNotInCompanionMode))
                End If
            End Set
        End Property

        Private Sub OnWindowCompanionModeChangedMessage(msg As WindowCompanionModeChangedMessage)
            IsInCompanionMode = msg.Content
        End Sub

        Public ReadOnly Property IsNotInCompanionMode As Boolean
            Get
                Return Not _isInCompanionMode
            End Get
        End Property

        Private _stabilizationCountdownSeconds As Integer
        Public Property StabilizationCountdownSeconds As Integer
            Get
                Return _stabilizationCountdownSeconds
            End Get
            Protected Set(value As Integer)
                _stabilizationCountdownSeconds = value
                RaisePropertyChanged(NameOf(StabilizationCountdownSeconds))
            End Set
        End Property

        Public ReadOnly Property DeviceCalibrationsViewModel As UsbCalibrationsViewModel
            Get
                Return _calibrationsViewModel
            End Get
        End Property

        Public ReadOnly Property SkipStabilizationCommand As RelayCommand
            Get
                Return _skipStabilizationCommand
            End Get
        End Property

    End Class
End Namespace
