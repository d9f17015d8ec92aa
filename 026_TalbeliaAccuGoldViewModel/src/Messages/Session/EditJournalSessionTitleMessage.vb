' MessageBase carrying a session Guid and a new title string. Both are written through the backing
' fields of read-only auto-properties.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class EditJournalSessionTitleMessage
        Inherits MessageBase

        Public Sub New(sessionId As Guid, newTitle As String)
            _SessionId = sessionId
            _NewTitle = newTitle
        End Sub

        Public ReadOnly Property SessionId As Guid

        Public ReadOnly Property NewTitle As String
    End Class
End Namespace
