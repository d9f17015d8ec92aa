' MessageBase subclass with no payload; it declares nothing beyond its type.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class WindowCompanionModeAboutToChangeMessage
        Inherits MessageBase

    End Class
End Namespace
