' Payload-free MessageBase subclass; it declares no fields or properties.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class CloseWaveDownloadProgressMessage
        Inherits MessageBase

    End Class
End Namespace
