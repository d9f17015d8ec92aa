' Empty MessageBase subclass; it has no fields or properties.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ShowConnectionManagementMenuMessage
        Inherits MessageBase

    End Class
End Namespace
