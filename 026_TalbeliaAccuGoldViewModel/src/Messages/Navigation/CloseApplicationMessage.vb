' MessageBase subclass without members; its type is the entire signal.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class CloseApplicationMessage
        Inherits MessageBase
    End Class
End Namespace
