' MessageBase subclass with no members; its type alone is the signal.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ShowProfileLibraryMessage
        Inherits MessageBase

    End Class
End Namespace
