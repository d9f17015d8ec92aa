' MessageBase subclass without members; the type alone conveys the request.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ShowShareRawSessionDialogMessage
        Inherits MessageBase
    End Class
End Namespace
