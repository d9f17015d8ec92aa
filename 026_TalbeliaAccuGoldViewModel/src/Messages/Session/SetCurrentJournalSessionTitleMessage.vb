' MessageBase carrying one new title string, stored once by the constructor and exposed read-only.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class SetCurrentJournalSessionTitleMessage
        Inherits MessageBase
        Public Sub New(newTitle As String)
            _NewTitle = newTitle
        End Sub

        Public ReadOnly Property NewTitle As String
    End Class
End Namespace
