Imports System.Net.Sockets
Imports System.IO

''' <summary> Attempts to create a network stream on a TCP socket connected to the
'''           specified port on the specified host.</summary>
Public NotInheritable Class TcpStreamCreator
	Implements Contracts.ICreateStreams

	''' <summary>
	''' Values are in milliseconds. They are Shared, so a change affects every creator on its
	''' next CreateStream.
	''' </summary>
	Public Shared Property TcpClientReceiveTimeout() As Integer = 6500
	Public Shared Property TcpClientSendTimeout() As Integer = 6500
	Public Shared Property TcpClientConnectTimeout() As Integer = 6500

	Private ReadOnly _host As String
	Private ReadOnly _port As Integer

	Private _tcpClient As Contracts.ISpeakTcp

	Public Sub New(host As String, port As Integer)
		_host = host
		_port = port
		ResetClient()
	End Sub

	Public Function CreateStream() As Stream Implements Contracts.ICreateStreams.CreateStream
		' Each call closes the previous client, so a stream returned earlier stops working.
		ResetClient()

		_tcpClient = Contracts.YukonDependencyFactory.CreateTcpClient()
		_tcpClient.ReceiveTimeout = TcpClientReceiveTimeout
		_tcpClient.SendTimeout = TcpClientSendTimeout
		Dim callback As New AsyncCallback(AddressOf OnConnectRequestCallback)
		Dim handle = _tcpClient.BeginConnect(_host, _port, callback, _tcpClient).AsyncWaitHandle
		' WaitOne only stops waiting; Connected decides success, and a timeout closes the
		' client.
		handle.WaitOne(TcpClientConnectTimeout)
		If Not _tcpClient.Connected Then
			'abort connecting
			_tcpClient.Close()
			Throw New TimeoutException()
		End If

		Return _tcpClient.GetStream()
	End Function

	Private Sub ResetClient()
		If _tcpClient IsNot Nothing Then
			_tcpClient.Close()
			_tcpClient = Nothing
		End If
	End Sub

	Private Sub OnConnectRequestCallback(connectRequest As IAsyncResult)
		' The connect is completed on the client that started it; a failed or closed
		' connect is reported by CreateStream through Connected.
		Dim client = TryCast(connectRequest.AsyncState, Contracts.ISpeakTcp)
		If client IsNot Nothing Then
			Try
				client.EndConnect(connectRequest)
			Catch ex As Exception
			End Try
		End If
	End Sub
End Class
