' Payload-free MessageBase subclass; its type is the entire message.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class OpenSessionMessage
        Inherits MessageBase
    End Class
End Namespace
