' Signals a canceled command; deriving from MeasurementProtocolException lets handlers for that
' base catch cancellations too, and it is excluded from coverage.
Namespace Exceptions


    <System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage>
    Public Class CommandCanceledException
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
