' Payload-free MessageBase subclass; its type is the only information it conveys.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Measurement

    Public Class RemoveBandwidthFilterMessage
        Inherits MessageBase

    End Class
End Namespace
