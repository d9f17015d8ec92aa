' Empty MessageBase subclass with no payload; its type is the only information.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
    Public Class MainViewModelLoadedMessage
        Inherits MessageBase
    End Class
End Namespace
