' Empty MessageBase subclass; its type is the only carried information.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class CloseShareRawSessionDialogMessage
        Inherits MessageBase
    End Class
End Namespace
