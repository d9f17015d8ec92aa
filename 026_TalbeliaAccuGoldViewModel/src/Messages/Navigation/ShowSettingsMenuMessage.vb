' Payload-free MessageBase subclass; it declares no members of its own.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ShowSettingsMenuMessage
        Inherits MessageBase

    End Class
End Namespace
