' Payload-free MessageBase subclass; it declares nothing of its own.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class StartNewSessionMessage
        Inherits MessageBase
    End Class

End Namespace
