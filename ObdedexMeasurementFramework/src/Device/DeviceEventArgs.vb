Namespace Device
    ''' <summary>
    ''' Carries the new state to DeviceStateChanged handlers; derived devices raise it through
    ''' MeasurementDevice.OnDeviceStateChanged.
    ''' </summary>
    Public Class DeviceStateChangedEventArgs
        Inherits EventArgs

        Public Sub New(deviceState As DeviceState)
            Me.DeviceState = deviceState
        End Sub

        Public ReadOnly Property DeviceState As DeviceState
    End Class

    ''' <summary>
    ''' SetConnectionState stores the flag before raising this, so handlers read the same value from
    ''' ConnectionIsOpen here and on the device.
    ''' </summary>
    Public Class DeviceConnectionStateChangedEventArgs
        Inherits EventArgs

        Public Sub New(connectionIsOpen As Boolean)
            Me.ConnectionIsOpen = connectionIsOpen
        End Sub

        Public ReadOnly Property ConnectionIsOpen As Boolean
    End Class
End Namespace
