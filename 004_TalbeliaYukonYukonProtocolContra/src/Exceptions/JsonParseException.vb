' Raised for JSON parse failures; it inherits System.Exception directly, so handlers catching
' MeasurementProtocolException do not catch it.
Namespace Exceptions

    Public Class JsonParseException
        Inherits System.Exception


        Public Sub New()
            MyBase.New()

        End Sub


        Public Sub New(ByVal message As String)
            MyBase.New(message)

        End Sub


        Public Sub New(ByVal message As String, ByVal inner As System.Exception)
            MyBase.New(message, inner)

        End Sub

    End Class
End Namespace
