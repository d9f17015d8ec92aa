Imports System.IO

''' <summary>
''' CreateStream is documented to return a new stream on every call.
''' </summary>
Public Interface ICreateStreams
   ''' <summary>
   ''' Creates a new instance of the stream.
   ''' </summary>
   ''' <returns>The stream.</returns>
   Function CreateStream() As Stream
End Interface
