' Base for settings menus bound to one measurement device: it keeps IsOffline in step with the
' device's connection events and owns the device's lifetime. The device constructor chains to the
' messenger-only constructor and then subscribes. Cleanup unsubscribes, disposes the device and
' clears the reference before base cleanup, so a second Cleanup skips the device work.
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Device
Imports Talbelia.Devices
Imports GalaSoft.MvvmLight.Messaging

Namespace ViewModels.Device.Settings
Public MustInherit Class DeviceSettingsViewModelBase

    Inherits SettingsMenuViewModelBase

    Private _device As MeasurementDevice
    ''' <summary>
    ''' Starts True, so the menu counts as offline until a connection event reports an open
    ''' connection.
    ''' </summary>
    Private _isOffline As Boolean = True

    Protected ReadOnly Property Device As MeasurementDevice
        Get
            Return _device
        End Get
    End Property

    Public Property IsOffline As Boolean
        Get
            Return _isOffline
        End Get
        Set
            _isOffline = Value
            RaisePropertyChanged("IsOffline")
        End Set
    End Property

    Protected Sub New(measurementDevice As MeasurementDevice, messenger As IMessenger)
        Me.New(messenger)
        _device = measurementDevice
        AddHandler _device.ConnectionStateChanged, AddressOf OnDeviceConnectionStateChanged
    End Sub

    Protected Sub New(messenger As IMessenger)
        MyBase.New(messenger)
    End Sub

    Public Overrides Sub Cleanup()
        If _device IsNot Nothing Then
            RemoveHandler Device.ConnectionStateChanged, AddressOf OnDeviceConnectionStateChanged
            _device.Dispose()
            _device = Nothing
        End If
        MyBase.Cleanup()
    End Sub

    Private Sub OnDeviceConnectionStateChanged(sender As Object, e As DeviceConnectionStateChangedEventArgs)
        DispatcherHelper.DispatchAsyncIfNecessary(Sub() IsOffline = Not e.ConnectionIsOpen)
    End Sub

End Class
End Namespace
