' Stand-in for Talbelia.Devices.Yukon.YukonTcpServer, the bridge (a native DLL in the shipped
' program) between the USB device and a loopback TCP port. Here it listens on 127.0.0.1:port and
' answers as a device would, through the simulated YukonDevice.

Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' Accepts any number of clients on 127.0.0.1:port. Every packet is six upper-case hex digits of
''' payload length followed by the ASCII payload; each request gets one reply packet, except
''' "DELETE /system/connection", which closes the client's connection without a reply.
''' </summary>
Public Class YukonTcpServer
    Implements IDisposable

    Private Const PrefixSize As Integer = 6

    Private ReadOnly _device As New YukonDevice
    Private ReadOnly _clients As New List(Of TcpClient)
    Private _listener As TcpListener
    Private _acceptThread As Thread

    ''' <summary>
    ''' Where the host keeps its raw data recordings (.agRaw); the program opens its replay file
    ''' dialog there.
    ''' </summary>
    Public Shared ReadOnly Property RawDataRecordingsDirectory As String =
        Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Yukon", "RawDataRecordings")

    ''' <summary>
    ''' How long zero stabilizing lasts after measuring starts (DELETE /system/state/zerostabilizing
    ''' ends it at once).
    ''' </summary>
    Public Property ZeroStabilizingDuration As TimeSpan
        Get
            Return _device.ZeroStabilizingDuration
        End Get
        Set(value As TimeSpan)
            _device.ZeroStabilizingDuration = value
        End Set
    End Property

    ''' <summary>
    ''' Number of state polls with the digitizer offline after which a sleep becomes pending.
    ''' </summary>
    Public Property IdlePollsUntilSleepPending As Integer
        Get
            Return _device.IdlePollsUntilSleepPending
        End Get
        Set(value As Integer)
            _device.IdlePollsUntilSleepPending = value
        End Set
    End Property

    ''' <summary>
    ''' The module type the device reports (descriptor SysModuleType): "PC", the USB digitizer, by
    ''' default; "T3" for the Touch device.
    ''' </summary>
    Public Property ModuleType As String
        Get
            Return _device.ModuleType
        End Get
        Set(value As String)
            _device.ModuleType = value
        End Set
    End Property

    ''' <summary>
    ''' How the device reports it is reached (descriptor SysConnectionType): "USB" by default,
    ''' "Wi-Fi" or "API Server".
    ''' </summary>
    Public Property ConnectionType As String
        Get
            Return _device.ConnectionType
        End Get
        Set(value As String)
            _device.ConnectionType = value
        End Set
    End Property

    ''' <summary>
    ''' Throws YukonTcpServerException when the port cannot be bound, as when another server
    ''' listens on it (001's start then tries the next port).
    ''' </summary>
    Public Sub Start(port As Integer)
        Dim listener = New TcpListener(IPAddress.Loopback, port)
        Try
            listener.Start()
        Catch ex As SocketException
            Throw New YukonTcpServerException("Could not listen on port " & port, ex)
        End Try
        _listener = listener
        _acceptThread = New Thread(AddressOf AcceptClients) With {.IsBackground = True, .Name = "YukonTcpServer"}
        _acceptThread.Start()
    End Sub

    Public Sub [Stop]()
        If _listener Is Nothing Then Return
        _listener.Stop()
        _listener = Nothing
        SyncLock _clients
            For Each client In _clients
                client.Close()
            Next
            _clients.Clear()
        End SyncLock
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
    End Sub

    Private Sub AcceptClients()
        Dim listener = _listener
        Try
            Do
                Dim client = listener.AcceptTcpClient()
                SyncLock _clients
                    _clients.Add(client)
                End SyncLock
                Dim thread = New Thread(Sub() Serve(client)) With {.IsBackground = True, .Name = "YukonTcpServerClient"}
                thread.Start()
            Loop
        Catch ex As SocketException
            ' The listener was stopped.
        Catch ex As ObjectDisposedException
        Catch ex As InvalidOperationException
        End Try
    End Sub

    Private Sub Serve(client As TcpClient)
        Try
            Using stream = client.GetStream()
                Do
                    Dim request = ReadPacket(stream)
                    If request Is Nothing Then Exit Do
                    Dim reply = _device.Answer(request)
                    If reply Is Nothing Then Exit Do
                    WritePacket(stream, reply)
                Loop
            End Using
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Finally
            client.Close()
            SyncLock _clients
                _clients.Remove(client)
            End SyncLock
        End Try
    End Sub

    ''' <summary>
    ''' Nothing when the client has closed the connection.
    ''' </summary>
    Private Shared Function ReadPacket(stream As Stream) As String
        Dim prefix = ReadExactly(stream, PrefixSize)
        If prefix Is Nothing Then Return Nothing
        Dim length = Convert.ToInt32(Encoding.ASCII.GetString(prefix), 16)
        Dim payload = ReadExactly(stream, length)
        If payload Is Nothing Then Return Nothing
        Return Encoding.ASCII.GetString(payload)
    End Function

    Private Shared Function ReadExactly(stream As Stream, count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim offset = 0
        While offset < count
            Dim read = stream.Read(buffer, offset, count - offset)
            If read <= 0 Then Return Nothing
            offset += read
        End While
        Return buffer
    End Function

    Private Shared Sub WritePacket(stream As Stream, text As String)
        Dim packet = Encoding.ASCII.GetBytes(text.Length.ToString("X6") & text)
        stream.Write(packet, 0, packet.Length)
    End Sub

End Class
