' Empty MessageBase subclass; its type is the only information it conveys.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation
    Public Class OpenTalbeliaWebsiteMessage
        Inherits MessageBase

    End Class
End Namespace
