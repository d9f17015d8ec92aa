' MessageBase subclass with no members; it conveys only its type.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation
    Public Class ShowJournalDialogMessage
        Inherits MessageBase

    End Class
End Namespace
