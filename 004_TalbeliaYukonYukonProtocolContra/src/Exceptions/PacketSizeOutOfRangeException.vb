' Signals a packet size outside the accepted range; as a MeasurementProtocolException it reaches
' handlers for that base, and is excluded from coverage.
Namespace Exceptions


    <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
    Public Class PacketSizeOutOfRangeException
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
