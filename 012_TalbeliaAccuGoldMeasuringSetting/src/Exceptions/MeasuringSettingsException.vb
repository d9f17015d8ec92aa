' Error type the settings repository throws when saving or deleting fails, wrapping the underlying
' exception.
Namespace Exceptions

Public Class MeasuringSettingsException : Inherits System.Exception
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

End Namespace
