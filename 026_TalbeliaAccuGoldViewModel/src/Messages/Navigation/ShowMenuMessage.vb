' Payload-free MessageBase subclass; its type is the only information.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ShowMenuMessage
        Inherits MessageBase

    End Class
End Namespace
