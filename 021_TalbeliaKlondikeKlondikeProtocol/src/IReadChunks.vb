Imports System.IO

''' <summary>
''' Represents an interface to an object that reads a message from a stream in chunks.
''' </summary>
Public Interface IReadChunks
   Inherits ICanBeCanceled, IReportProgress

   ''' <summary>
   ''' Reads the message of the specified size from the stream.
   ''' </summary>
   ''' <param name="input">The stream to read from.</param>
   ''' <param name="totalMessageSize">The total size of the message.</param>
   ''' <returns>The bytes read.</returns>
   Function Read(input As Stream, totalMessageSize As Integer) As Byte()
End Interface
