' Member-less MessageBase subclass; its type alone is the request.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class StartNewJournalSessionMessage
        Inherits MessageBase

    End Class
End Namespace
