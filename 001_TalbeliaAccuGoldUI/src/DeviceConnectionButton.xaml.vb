''' <summary>
''' Declares the button type only; it adds no members or code here.
''' </summary>
Public Class DeviceConnectionButton

End Class
