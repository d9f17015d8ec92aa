' Concrete exception deriving from the abstract MeasurementProtocolException, so a catch of that
' base also catches it; each constructor passes straight through.
Namespace Exceptions
<System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
Public Class PacketProtocolException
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
