' Empty MessageBase subclass; it carries only the base sender and target.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class CloseJournalDialogMessage
        Inherits MessageBase
    End Class
End Namespace
