Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Sockets
Imports Talbelia.Devices.Yukon
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Commands
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.TcpTransport

''' <summary>
''' The stand-in device on a free loopback port and the client chain the program builds for a TCP
''' connection (YukonDeviceModel.InitYukonClient / InitSessionControlAdapter): keep-alive
''' transporter, CommandsFactory, YukonSequenceFactory, YukonClientFactory, then the block-until-
''' connected and async decorators. Every client event is recorded for the Wait helpers.
''' </summary>
Friend NotInheritable Class LoopbackDevice
    Implements IDisposable

    ''' <summary>
    ''' One 8-second limit serves both the Wait helpers and
    ''' BlockUntilConnectedAsyncYukonClientDecorator.
    ''' </summary>
    Private Shared ReadOnly Timeout As TimeSpan = TimeSpan.FromSeconds(8)

    Public ReadOnly Port As Integer = FreePort()
    Public Server As YukonTcpServer
    Public ReadOnly Transporter As VersionedTcpPacketsKeepConnectionAliveTransporter
    Public ReadOnly Client As IAmAYukonClient
    Public ReadOnly Session As IControlAYukonSession
    Public ReadOnly States As New ConcurrentQueue(Of YukonStateBase)
    Public ReadOnly Events As New ConcurrentQueue(Of KeyValuePair(Of String, EventArgs))

    Public Sub New(Optional withServer As Boolean = True)
        ' The registry is shared static state, so it is cleared before registering; otherwise
        ' factories left by an earlier test would remain.
        YukonDependencyFactory.Reset()
        YukonDependencyFactory.Register(New SleeperFactory)
        YukonDependencyFactory.Register(New TcpClientFactory)
        TcpStreamCreator.TcpClientConnectTimeout = 1000
        ' Without a server the first connection fails, which is the case the no-device test needs.
        If withServer Then StartServer()

        Transporter = New VersionedTcpPacketsKeepConnectionAliveTransporter(IPAddress.Loopback.ToString(), Port)
        Dim allCommands = CommandsFactory.Instance.GetCommands(Transporter)
        Dim sequenceFactory = New YukonSequenceFactory(allCommands) With {
            .WaitTimeForIdleOnConnect = TimeSpan.FromMilliseconds(200),
            .WaitTimeForReconnectAfterException = 200
        }
        Dim yukonClient = YukonClientFactory.Create(sequenceFactory)
        Client = yukonClient
        ' Session is the decorated client used to start and stop, while Client is the undecorated
        ' one that tests call directly and subscribe to.
        Session = New AsyncYukonClientDecorator(New BlockUntilConnectedAsyncYukonClientDecorator(yukonClient, Timeout))

        AddHandler Client.StateChanged, Sub(s, e) States.Enqueue(e.State)
        AddHandler Client.FinishedMeasurement, Sub(s, e) Record("FinishedMeasurement", e)
        AddHandler Client.FullResolutionWaveAvailable, Sub(s, e) Record("FullResolutionWaveAvailable", e)
        AddHandler Client.FullResolutionWaveMissing, Sub(s, e) Record("FullResolutionWaveMissing", e)
        AddHandler Client.FullResolutionWaveDownloadProgressChanged, Sub(s, e) Record("FullResolutionWaveDownloadProgressChanged", e)
        AddHandler Client.FileTransferInitialized, Sub(s, e) Record("FileTransferInitialized", e)
        AddHandler Client.FileTransferred, Sub(s, e) Record("FileTransferred", e)
        AddHandler Client.FileTransferFinalized, Sub(s, e) Record("FileTransferFinalized", e)
        AddHandler Client.FileTransferAborted, Sub(s, e) Record("FileTransferAborted", e)
    End Sub

    Public Sub StartServer()
        Server = New YukonTcpServer With {.ZeroStabilizingDuration = TimeSpan.Zero}
        Server.Start(Port)
    End Sub

    Private Sub Record(name As String, e As EventArgs)
        Events.Enqueue(New KeyValuePair(Of String, EventArgs)(name, e))
    End Sub

    ''' <summary>
    ''' Starts the session and waits until the client reports the idle digitizer.
    ''' </summary>
    Public Sub Connect()
        Session.Start()
        ' WaitForState looks at every state recorded so far, so Idle from an earlier connection
        ' would also satisfy it unless ClearRecorded was called in between.
        WaitForState(Of IdleState)()
    End Sub

    Public Sub WaitForState(Of T As YukonStateBase)()
        WaitUntil(Function() States.Any(Function(x) TypeOf x Is T), GetType(T).Name)
    End Sub

    ''' <summary>
    ''' The arguments of the first recorded event of this name (optionally the first that fits).
    ''' </summary>
    Public Function WaitForEvent(Of T As EventArgs)(name As String, Optional fits As Func(Of T, Boolean) = Nothing) As T
        Dim found As T = Nothing
        ' The lambda assigns found on every poll, so after WaitUntil returns, found holds the
        ' match from the last, successful check.
        WaitUntil(Function()
                      ' DirectCast throws InvalidCastException if an event of this name was
                      ' recorded with other argument types than T.
                      found = Events.Where(Function(x) x.Key = name).Select(Function(x) DirectCast(x.Value, T)).
                          FirstOrDefault(Function(x) fits Is Nothing OrElse fits(x))
                      Return found IsNot Nothing
                  End Function, name)
        Return found
    End Function

    Public Sub ClearRecorded()
        Dim ignoredState As YukonStateBase = Nothing
        Dim ignoredEvent As KeyValuePair(Of String, EventArgs) = Nothing
        ' Each queue is emptied with TryDequeue until nothing is left, so waits that come after it
        ' only see what is recorded from then on.
        While States.TryDequeue(ignoredState)
        End While
        While Events.TryDequeue(ignoredEvent)
        End While
    End Sub

    Private Shared Sub WaitUntil(condition As Func(Of Boolean), what As String)
        ' The condition is checked every 20 ms until the 8-second deadline, roughly 400 checks,
        ' and a TimeoutException names what was awaited.
        Dim deadline = DateTime.Now + Timeout
        While Not condition()
            If DateTime.Now > deadline Then Throw New TimeoutException("Waited in vain for " & what)
            Thread.Sleep(20)
        End While
    End Sub

    Private Shared Function FreePort() As Integer
        Dim listener = New TcpListener(IPAddress.Loopback, 0)
        ' Port 0 makes the operating system pick a free port; it is read back and the listener is
        ' stopped so the server can bind to it.
        listener.Start()
        Dim port = DirectCast(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A client that is still online is stopped, and the wait for Offline comes before
        ' disposing the transporter, the server and the registry.
        If Not TypeOf Client.State Is OfflineState Then
            Session.Stop()
            WaitForState(Of OfflineState)()
        End If
        Transporter.Dispose()
        If Server IsNot Nothing Then Server.Dispose()
        YukonDependencyFactory.Reset()
    End Sub

    Private Class SleeperFactory
        Implements IAmADependencyFactory(Of ICanSleep)

        Public Function Create() As ICanSleep Implements IAmADependencyFactory(Of ICanSleep).Create
            Return New Sleeper
        End Function

        ''' <summary>
        ''' The non-generic Create forwards to the typed one, so both ways of asking the registry
        ''' return a new Sleeper.
        ''' </summary>
        Private Function CreateObject() As Object Implements IAmADependencyFactory.Create
            Return Create()
        End Function

        Public Function GetGenericType() As Type Implements IAmADependencyFactory.GetGenericType
            Return GetType(ICanSleep)
        End Function
    End Class

    ''' <summary>
    ''' Waits at most 50 ms, so the loop's 300 ms cycle and the reconnect pauses pass quickly.
    ''' </summary>
    Private Class Sleeper
        Implements ICanSleep

        Public Sub Sleep(milliseconds As Integer) Implements ICanSleep.Sleep
            ' Requested waits are capped at 50 ms: a 300 ms request sleeps 50 ms, while a 20 ms
            ' request sleeps the full 20 ms.
            Thread.Sleep(Math.Min(milliseconds, 50))
        End Sub

        Public Sub Sleep(time As TimeSpan) Implements ICanSleep.Sleep
            ' The TimeSpan is converted to whole milliseconds, so the same 50 ms cap applies.
            Sleep(CInt(time.TotalMilliseconds))
        End Sub
    End Class

    ''' <summary>
    ''' A plain System.Net.Sockets.TcpClient behind ISpeakTcp, as the program registers one.
    ''' </summary>
    Private Class TcpClientFactory
        Implements IAmADependencyFactory(Of ISpeakTcp)

        Public Function Create() As ISpeakTcp Implements IAmADependencyFactory(Of ISpeakTcp).Create
            Return New LoopbackTcpClient
        End Function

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
            ' The ISpeakTcp argument is passed as the state object of the async call, and the
            ' callback reads it back from the IAsyncResult.
            Return _client.BeginConnect(host, port, requestCallback, tcpClient)
        End Function

        Public Sub EndConnect(connectRequest As IAsyncResult) Implements ISpeakTcp.EndConnect
            Try
                _client.EndConnect(connectRequest)
            Catch ex As Exception
                ' A refused connection leaves Connected False; the caller reports it.
            End Try
        End Sub

        Public Function GetStream() As IO.Stream Implements ISpeakTcp.GetStream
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
