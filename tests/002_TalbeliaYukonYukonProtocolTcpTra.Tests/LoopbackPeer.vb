Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Talbelia.Yukon.YukonProtocol.Contracts

''' <summary>
''' The far end of a loopback connection, driven byte by byte by the test, and the ISpeakTcp
''' registration the transport's TcpStreamCreator takes its client from.
''' </summary>
Friend NotInheritable Class LoopbackPeer
    Implements IDisposable

    ''' <summary>
    ''' Port 0 lets the system pick a free loopback port, so parallel tests never clash; Port reads
    ''' the chosen number back.
    ''' </summary>
    Private ReadOnly _listener As New TcpListener(IPAddress.Loopback, 0)
    Private _connection As TcpClient

    Public Sub New()
        ' Reset runs before Register and again in Dispose, so the transport's TcpStreamCreator
        ' gets this peer's factory for exactly this peer's lifetime.
        YukonDependencyFactory.Reset()
        YukonDependencyFactory.Register(New TcpClientFactory)
        ' Listening starts here, so the transport can connect before Accept is called; its
        ' connection waits in the listener's backlog until then.
        _listener.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            ' LocalEndpoint holds the real port only once Start has bound it, which the
            ' constructor has already done.
            Return DirectCast(_listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Accept()
        ' A test may call Accept again to take the transport's reconnect; the old socket is closed
        ' first.
        If _connection IsNot Nothing Then _connection.Close()
        _connection = _listener.AcceptTcpClient()
        ' Reads then fail after 5000 ms instead of hanging when the transport sends too little.
        _connection.ReceiveTimeout = 5000
    End Sub

    Public Function ReadRaw(count As Integer) As String
        Dim buffer(count - 1) As Byte
        Dim offset = 0
        While offset < count
            Dim read = _connection.GetStream().Read(buffer, offset, count - offset)
            ' Zero bytes means the transport closed the connection before count bytes arrived.
            If read = 0 Then Throw New EndOfStreamException()
            offset += read
        End While
        Return Encoding.ASCII.GetString(buffer)
    End Function

    ''' <summary>
    ''' Reads one packet by its length prefix and returns the payload.
    ''' </summary>
    Public Function ReadPacket() As String
        ' For example, the prefix "00000C" is hex for 12, so the next 12 bytes are read as the
        ' payload.
        Return ReadRaw(Convert.ToInt32(ReadRaw(6), 16))
    End Function

    ''' <summary>
    ''' The text goes out as is, with no length prefix, so tests can send well-formed or broken
    ''' packets.
    ''' </summary>
    Public Sub WriteRaw(text As String)
        Dim bytes = Encoding.ASCII.GetBytes(text)
        _connection.GetStream().Write(bytes, 0, bytes.Length)
    End Sub

    Public Sub CloseConnection()
        _connection.Close()
        _connection = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _connection IsNot Nothing Then _connection.Close()
        _listener.Stop()
        YukonDependencyFactory.Reset()
    End Sub

    Private Class TcpClientFactory
        Implements IAmADependencyFactory(Of ISpeakTcp)

        ''' <summary>
        ''' Each call returns a new client, so every connect the transport makes gets its own
        ''' socket.
        ''' </summary>
        Public Function Create() As ISpeakTcp Implements IAmADependencyFactory(Of ISpeakTcp).Create
            Return New LoopbackTcpClient
        End Function

        ''' <summary>
        ''' The non-generic interface's Create hands back the same object as the generic one.
        ''' </summary>
        Private Function CreateObject() As Object Implements IAmADependencyFactory.Create
            Return Create()
        End Function

        Public Function GetGenericType() As Type Implements IAmADependencyFactory.GetGenericType
            Return GetType(ISpeakTcp)
        End Function
    End Class

    Private Class LoopbackTcpClient
        Implements ISpeakTcp

        Private ReadOnly _client As New TcpClient

        Public Function BeginConnect(host As String, port As Integer, requestCallback As AsyncCallback, tcpClient As ISpeakTcp) As IAsyncResult Implements ISpeakTcp.BeginConnect
            ' The ISpeakTcp passed in becomes the async state, so the callback finds it as the
            ' result's AsyncState.
            Return _client.BeginConnect(host, port, requestCallback, tcpClient)
        End Function

        Public Sub EndConnect(connectRequest As IAsyncResult) Implements ISpeakTcp.EndConnect
            _client.EndConnect(connectRequest)
        End Sub

        Public Function GetStream() As Stream Implements ISpeakTcp.GetStream
            Return _client.GetStream()
        End Function

        Public Property ReceiveTimeout As Integer Implements ISpeakTcp.ReceiveTimeout
            Get
                Return _client.ReceiveTimeout
            End Get
            Set(value As Integer)
                _client.ReceiveTimeout = value
            End Set
        End Property

        Public Property SendTimeout As Integer Implements ISpeakTcp.SendTimeout
            Get
                Return _client.SendTimeout
            End Get
            Set(value As Integer)
                _client.SendTimeout = value
            End Set
        End Property

        Public Sub Close() Implements ISpeakTcp.Close
            _client.Close()
        End Sub

        Public ReadOnly Property Connected As Boolean Implements ISpeakTcp.Connected
            Get
                Return _client.Connected
            End Get
        End Property
    End Class

End Class
