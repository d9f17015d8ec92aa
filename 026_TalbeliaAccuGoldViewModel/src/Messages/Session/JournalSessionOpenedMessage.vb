' GenericMessage carrying a session Guid as Content, passed through without checks.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class JournalSessionOpenedMessage
        Inherits GenericMessage(Of Guid)

        Public Sub New(sessionId As Guid)
            MyBase.New(sessionId)
        End Sub

    End Class
End Namespace
