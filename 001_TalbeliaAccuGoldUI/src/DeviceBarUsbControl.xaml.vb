''' <summary>
''' Declares this control type with no members or logic of its own.
''' </summary>
Public Class DeviceBarUsbControl
End Class
