' An empty MessageBase subclass that recipients tell apart by its type alone.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
    Public Class ShowApplicationInfoDialogMessage
        Inherits MessageBase
    End Class
End Namespace
