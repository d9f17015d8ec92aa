' Signals a packet-level protocol error; it derives from MeasurementProtocolException, offers the
' three standard constructors, and is excluded from code coverage.
Namespace Exceptions

    <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
    Public Class PacketProtocolException
        Inherits MeasurementProtocolException


        Public Sub New()
        End Sub


        Public Sub New(message As String)
            MyBase.New(message)
        End Sub


        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)

        End Sub

    End Class

End Namespace
