' Stand-in for Talbelia.Devices.Yukon.YukonTcpServerException of the native USB bridge: thrown
' when the simulated device cannot listen on the requested port.

Public Class YukonTcpServerException
    Inherits Exception

    Public Sub New(message As String, inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class
