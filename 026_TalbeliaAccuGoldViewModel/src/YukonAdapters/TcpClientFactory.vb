' Provides the TCP transport dependency as a thin wrapper over System.Net.Sockets.TcpClient, plus
' a factory that creates a new wrapper on each request. Each wrapped operation converts socket
' failures into WrappedSocketException. A direct SocketException is rethrown as one. An
' IOException whose inner exception is a SocketException is rethrown as a new IOException that
' wraps one. Any other IOException propagates unchanged. EndConnect differs: it logs failures
' instead of throwing. Dispose cleans up by calling Close.
Imports System.Net.Sockets
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonClient.Contracts.Exceptions


Namespace YukonAdapters
    Friend Class TcpClientFactory : Implements IAmADependencyFactory(Of ISpeakTcp)

        ''' <summary>
        ''' Returns a new client on every call. Nothing is cached or shared.
        ''' </summary>
        Public Function Create() As ISpeakTcp Implements IAmADependencyFactory(Of ISpeakTcp).Create
            Return New WindowsTcpClient()
        End Function

        ''' <summary>
        ''' Satisfies the non-generic interface by delegating to the typed Create.
        ''' </summary>
        Private Function IAmADependencyFactory_Create() As Object Implements IAmADependencyFactory.Create
            Return Create()
        End Function

        ''' <summary>
        ''' Reports ISpeakTcp as the interface type this factory produces.
        ''' </summary>
        Public Function GetGenericType() As Type Implements IAmADependencyFactory.GetGenericType
            Return GetType(ISpeakTcp)
        End Function

    End Class

    Friend Class WindowsTcpClient : Implements ISpeakTcp, IDisposable

        Private Shared ReadOnly Log As New Logger()
        ''' <summary>
        ''' The single TcpClient created in the constructor. Every member delegates to it.
        ''' </summary>
        Private ReadOnly _tcpClient As TcpClient
        Private disposedValue As Boolean

#Region "Public Interface"

        Public ReadOnly Property Connected As Boolean Implements ISpeakTcp.Connected
            Get
                Return _tcpClient.Connected
            End Get
        End Property

        Public Property ReceiveTimeout As Integer Implements ISpeakTcp.ReceiveTimeout
            Get
                Return _tcpClient.ReceiveTimeout
            End Get
            Set(value As Integer)
                _tcpClient.ReceiveTimeout = value
            End Set
        End Property

        Public Property SendTimeout As Integer Implements ISpeakTcp.SendTimeout
            Get
                Return _tcpClient.SendTimeout
            End Get
            Set(value As Integer)
                _tcpClient.SendTimeout = value
            End Set
        End Property

        Public Sub New()
            Try
                _tcpClient = New TcpClient()

            Catch e As SocketException
                ' This path passes ErrorCode, while the IOException path passes NativeErrorCode.
                Throw New WrappedSocketException(e.Message, e.ErrorCode, e)
            Catch e As IO.IOException
                ' Throws a repacked IOException when the inner exception is a SocketException.
                ' Otherwise it returns, and the original IOException is rethrown.
                HandleExceptionIfInnerIsASocketException(e)
                Throw
            End Try
        End Sub

        Public Sub Close() Implements ISpeakTcp.Close
            Try
                _tcpClient.Close()
            Catch e As SocketException
                Throw New WrappedSocketException(e.Message, e.ErrorCode, e)
            Catch e As IO.IOException
                HandleExceptionIfInnerIsASocketException(e)
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Returns normally when there is no inner SocketException, leaving the caller to rethrow
        ''' the original. Otherwise it throws itself, so the caller's Throw is not reached.
        ''' </summary>
        Private Shared Sub HandleExceptionIfInnerIsASocketException(ex As IO.IOException)
            Dim socketException As SocketException = TryCast(ex.InnerException, SocketException)
            If socketException Is Nothing Then
                Return
            End If
            Log.Warn("Repacking and throwing IOException with inner SocketException", ex)
            ' Keeps the IOException type and message so existing IOException handlers still catch
            ' it. The socket details travel in the wrapped inner exception.
            Throw New IO.IOException(ex.Message, New WrappedSocketException(socketException.Message, socketException.NativeErrorCode, socketException))
        End Sub

        Public Function BeginConnect(host As String,
                                     port As Integer,
                                     requestCallback As AsyncCallback,
                                     tcpClient As ISpeakTcp) As IAsyncResult Implements ISpeakTcp.BeginConnect
            Try
                ' The ISpeakTcp wrapper is passed as the async state, so the callback can read it
                ' back from AsyncState and call EndConnect on it.
                Return _tcpClient.BeginConnect(host, port, requestCallback, tcpClient)
            Catch e As SocketException
                Throw New WrappedSocketException(e.Message, e.ErrorCode, e)
            Catch e As IO.IOException
                HandleExceptionIfInnerIsASocketException(e)
                Throw
            End Try
        End Function

        Public Sub EndConnect(connectRequest As IAsyncResult) Implements ISpeakTcp.EndConnect
            Try
                _tcpClient.EndConnect(connectRequest)

            Catch ex As Exception
                Log.Warn("EndConnect encountered an exception", ex)
            End Try
        End Sub

        Public Function GetStream() As IO.Stream Implements ISpeakTcp.GetStream
            Try
                Return _tcpClient.GetStream()
            Catch e As SocketException
                Throw New WrappedSocketException(e.Message, e.ErrorCode, e)
            Catch e As IO.IOException
                HandleExceptionIfInnerIsASocketException(e)
                Throw
            End Try
        End Function

#End Region

#Region "IDispose"

        ''' <summary>
        ''' Closing the client is the only cleanup, and it runs once, on the first Dispose.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    Me.Close()
                End If
            End If

            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub

#End Region

    End Class
End Namespace
