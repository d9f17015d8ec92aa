' Exception that ITransportSizedPackets.ReceivePacket declares for an out-of-range packet size; it
' only forwards its constructors to MeasurementProtocolException.
Namespace Exceptions
<System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
Public Class PacketSizeOutOfRangeException
   Inherits MeasurementProtocolException

   Public Sub New()
      MyBase.New()
   End Sub

   Public Sub New(message As String)
      MyBase.New(message)
   End Sub

   Public Sub New(message As String, inner As Exception)
      MyBase.New(message, inner)
   End Sub

End Class
End Namespace
