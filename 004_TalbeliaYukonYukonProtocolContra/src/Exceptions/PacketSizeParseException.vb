' Signals a packet size that could not be parsed; it derives from MeasurementProtocolException and
' is excluded from code coverage measurement.
Namespace Exceptions

    <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
    Public Class PacketSizeParseException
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
