' Payload-free MessageBase subclass; it declares nothing beyond its type.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class CloseDeviceDashboardDialogMessage
        Inherits MessageBase
    End Class
End Namespace
