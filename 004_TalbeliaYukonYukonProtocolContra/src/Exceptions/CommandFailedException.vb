' Base for failed-command errors; CommandErrorInReplyException derives from it, so catching this
' also catches reply errors.
Namespace Exceptions

    Public Class CommandFailedException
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
