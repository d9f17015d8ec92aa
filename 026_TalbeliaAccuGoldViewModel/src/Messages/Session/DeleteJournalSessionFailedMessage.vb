' Empty MessageBase subclass; its type is the only information it conveys.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class DeleteJournalSessionFailedMessage
        Inherits MessageBase
    End Class

End Namespace
