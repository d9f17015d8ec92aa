' Empty MessageBase subclass; its type alone distinguishes it from other messages.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class EnterWindowCompanionModeOnAppStartMessage
        Inherits MessageBase

    End Class
End Namespace
