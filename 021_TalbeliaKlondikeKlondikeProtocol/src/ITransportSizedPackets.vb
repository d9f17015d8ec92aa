Imports System.IO

''' <summary>
''' Represents an interface that can send and receive binary packets of text that can be as large as many gigabytes.
''' </summary>
Public Interface ITransportSizedPackets
   Inherits IDisposable, ICanBeCanceled, IReportProgress

#Region "Properties"
   ''' <summary>
   ''' Gets a value indicating whether this socket is open.
   ''' </summary>
   ReadOnly Property IsSocketOpen As Boolean

#End Region

#Region "Methods"

   ''' <summary>
   ''' Opens this instance.
   ''' </summary>
   Sub Open()

   ''' <summary>
   ''' Sends the packet asynchronously.
   ''' </summary>
   ''' <param name="text">The text.</param>
   Sub SendPacket(text As String)

   ''' <summary>
   ''' Receives the packet and returns it as a string.
   ''' </summary>
   ''' <returns>The string of the packet.</returns>
   ''' <exception cref="System.ObjectDisposedException"></exception>
   ''' <exception cref="System.ArgumentNullException">output</exception>
   ''' <exception cref="PacketSizeParseException">Size was not present in the packet start.</exception>
   ''' <exception cref="PacketSizeOutOfRangeException">Size is zero or exceeds two billions.</exception>
   ''' <exception cref="System.IO.IOException"></exception>
   ''' <exception cref="System.ObjectDisposedException"></exception>
   Function ReceivePacket() As String

   ''' <summary>
   ''' Closes this instance.
   ''' </summary>
   ''' <exception cref="Exception"></exception>
   Sub Close()

#End Region

End Interface
