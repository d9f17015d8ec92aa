' Adapts the framework TcpClient to ISpeakTcp, forwarding connection state, timeouts, connecting,
' streaming and closing to one TcpClient created in the constructor. Every forwarded call
' translates failures the same way: a SocketException becomes a WrappedSocketException, an
' IOException whose inner exception is a SocketException is rethrown as a new IOException wrapping
' it, and any other IOException propagates unchanged.
Imports System.IO
Imports System.Net.Sockets
Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Klondike
''' <summary>
''' Wraps .NET TcpClient to provide an interface for using our ISpeakTcp
''' 
''' Requirement References:
'''     Requirement 1.1, 2.3, 2.3.1, 2.3.2, 2.11
'''     Obvalia HL-18-127, HL-20-5
''' </summary> 
Friend Class WindowsTcpClient
    Implements ISpeakTcp, IDisposable

    Private Shared ReadOnly Log As New Logger()

    Private ReadOnly _tcpClient As TcpClient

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
            ' Even construction can fail at the socket layer, so it gets the same translation as
            ' the other calls.
            _tcpClient = New TcpClient
        Catch ex As SocketException
            Throw New WrappedSocketException(ex.Message, ex.ErrorCode, ex)
        Catch ex As IOException
            HandleExceptionIfInnerIsASocketException(ex)
            ' Reached only when the helper did not throw, so the bare Throw rethrows the original
            ' IOException with its stack trace.
            Throw
        End Try
    End Sub

    Public Sub Close() Implements ISpeakTcp.Close
        Try
            _tcpClient.Close()
        Catch ex As SocketException
            Throw New WrappedSocketException(ex.Message, ex.ErrorCode, ex)
        Catch ex As IOException
            HandleExceptionIfInnerIsASocketException(ex)
            Throw
        End Try
    End Sub

    Private Shared Sub HandleExceptionIfInnerIsASocketException(ex As IOException)
        ' Only a SocketException directly inside the IOException is repacked; the new IOException
        ' keeps the outer message, and the wrapped error code comes from NativeErrorCode.
        Dim socketEx As SocketException = TryCast(ex.InnerException, SocketException)
        If socketEx IsNot Nothing Then
            Log.Warn("Repacking and throwing IOException with inner SocketException", ex)
            Throw New IOException(ex.Message, New WrappedSocketException(socketEx.Message, socketEx.NativeErrorCode, socketEx))
        End If
    End Sub

    Public Function BeginConnect(ByVal host As String, ByVal port As Integer, ByVal requestCallback As AsyncCallback, tcpClient As ISpeakTcp) As IAsyncResult Implements ISpeakTcp.BeginConnect
        Try
            ' The passed ISpeakTcp becomes the async state, so the callback can read it back from
            ' the IAsyncResult's AsyncState.
            Return _tcpClient.BeginConnect(host, port, requestCallback, tcpClient)
        Catch ex As SocketException
            Throw New WrappedSocketException(ex.Message, ex.ErrorCode, ex)
        Catch ex As IOException
            HandleExceptionIfInnerIsASocketException(ex)
            Throw
        End Try
    End Function

    Public Function GetStream() As Stream Implements ISpeakTcp.GetStream
        Try
            Return _tcpClient.GetStream()
        Catch ex As SocketException
            Throw New WrappedSocketException(ex.Message, ex.ErrorCode, ex)
        Catch ex As IOException
            HandleExceptionIfInnerIsASocketException(ex)
            Throw
        End Try
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Close runs only on the first explicit Dispose; later calls do nothing, and any wrapped
        ' exception from Close propagates out of Dispose.
        If Not Me.disposedValue Then
            If disposing Then
                Me.Close()
            End If

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

#End Region
End Class
End Namespace
