' Empty MessageBase subclass; its type alone forms the message.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ToggleWindowCompanionModeMessage
        Inherits MessageBase

    End Class
End Namespace
