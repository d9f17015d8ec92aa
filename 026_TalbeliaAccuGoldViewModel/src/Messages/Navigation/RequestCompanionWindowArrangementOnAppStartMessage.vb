' Payload-free MessageBase subclass; it declares nothing beyond its type name.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class RequestCompanionWindowArrangementOnAppStartMessage
        Inherits MessageBase

    End Class
End Namespace
