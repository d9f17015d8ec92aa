Imports System.IO
Imports System.Net.Sockets
Imports Talbelia.Klondike.KlondikeProtocol.Contracts.Exceptions

''' <summary>
''' A class that connects to a tcp server and communicates via synchronous streams.
''' </summary>
Public Interface ISpeakTcp

#Region "Properties"

   ''' <summary>
   ''' Gets a value indicating whether the client is connected to a remote host or not.
   ''' </summary>
   ReadOnly Property Connected As Boolean

   ''' <summary>
   ''' Gets or sets the time communications methods will block.
   ''' </summary>
   Property ReceiveTimeout As Integer

   ''' <summary>
   ''' Gets or sets the time sending operations are allowed to block.
   ''' </summary>
   Property SendTimeout As Integer

#End Region

#Region "Methods"

   ''' <summary>
   ''' Begins an asynchronous request for a remote host connection.
   ''' </summary>
   ''' <param name="host">Name or IP address of the host.</param>
   ''' <param name="port">Port number of the host.</param>
   ''' <param name="requestCallback">An AsyncCallback delegate that references the method to invoke when the operation is completed.</param>
   ''' <param name="tcpClient">A user-defined object that contains information about the connect operation. This object is passed to the requestCallback delegate when the operation is completed.</param>
   ''' <returns>An IAsyncResult that references the asynchronous connection.</returns>
   ''' <exception cref="System.ObjectDisposedException">The TcpClient has been closed..</exception>
   ''' <exception cref="System.ArgumentOutOfRangeException">The port number is not valid.</exception>
   ''' <exception cref="SocketException">An error occurred when accessing the socket.  See the Remarks section below for more information.</exception>
   ''' <exception cref="ConnectTimedoutException">Timedout while opening the connection.</exception>
   ''' <exception cref="ConnectRefusedException">The host refused the connection.</exception>
   ''' <exception cref="ConnectAlreadyException">The connection is already opened and in use.</exception>
   ''' <exception cref="ArgumentException">The specified port is not between System.Net.IPEndPoint.MinPort and System.Net.IPEndPoint.MaxPort.</exception>
   Function BeginConnect(host As String, port As Integer, requestCallback As AsyncCallback, tcpClient As ISpeakTcp) As IAsyncResult

   ''' <summary>
   ''' Returns the stream used to send and receive data in the connection.
   ''' </summary>
   ''' <returns>The Stream used to send and receive data.</returns>
   Function GetStream() As Stream

   ''' <summary>
   ''' Closes the connection.
   ''' </summary>
   Sub Close()

#End Region

End Interface
