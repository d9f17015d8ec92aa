' Finds a free TCP port on the loopback address and remembers it as CurrentPort, behind a
' replaceable shared instance. The first instance picks a port at construction, and
' ScanNextFreePort picks a new one.
Imports System.Net
Imports System.Net.Sockets

Public NotInheritable Class YukonPortScanner : Implements IYukonPortScanner
    Private Shared _singleton As Object = New YukonPortScanner
    Private _port As Integer

    Public Shared ReadOnly Property [Default] As IYukonPortScanner
        Get
            Return CType(_singleton, IYukonPortScanner)
        End Get
    End Property

    Public Shared Sub Reset(instance As IYukonPortScanner)
        _singleton = instance
    End Sub

    Public ReadOnly Property CurrentPort As Integer Implements IYukonPortScanner.CurrentPort
        Get
            Return _port
        End Get
    End Property

    Private Sub New()
        _port = GetFreePort()
    End Sub

    Public Function ScanNextFreePort() As Integer Implements IYukonPortScanner.ScanNextFreePort
        _port = GetFreePort()
        Return _port
    End Function

    Private Shared Function GetFreePort() As Integer
        ' Port 0 asks the operating system to assign an unused port. The listener is stopped at
        ' once, so the port is only known to be free at that moment.
        Dim tcpListener As TcpListener = New TcpListener(IPAddress.Loopback, 0)
        tcpListener.Start()
        Dim result = CType(tcpListener.LocalEndpoint, IPEndPoint).Port
        tcpListener.[Stop]()
        Return result
    End Function

End Class
