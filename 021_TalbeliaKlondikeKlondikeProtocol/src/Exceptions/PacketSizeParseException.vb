Namespace Exceptions
''' <summary>
''' Represent an error while trying to parse a packet size.
''' </summary>
<System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
Public Class PacketSizeParseException
   Inherits MeasurementProtocolException


   ''' <summary>
   ''' Initializes a new instance of the <see cref="PacketSizeParseException"/> class with a default values.
   ''' </summary>
   Public Sub New()
      ' Documented on ReceivePacket for a size missing from the packet start, unlike
      ' PacketSizeOutOfRangeException, which covers a size that was read but not accepted.
      MyBase.New()
   End Sub

   ''' <summary>
   ''' Initializes a new instance of the <see cref="PacketSizeParseException"/> class with the specified message.
   ''' </summary>
   Public Sub New(message As String)
      MyBase.New(message)
   End Sub

   ''' <summary>
   ''' Initializes a new instance of the <see cref="PacketSizeParseException"/> class with the specified message and inner exception.
   ''' </summary>
   Public Sub New(message As String, inner As Exception)
      MyBase.New(message, inner)
   End Sub
End Class
End Namespace
