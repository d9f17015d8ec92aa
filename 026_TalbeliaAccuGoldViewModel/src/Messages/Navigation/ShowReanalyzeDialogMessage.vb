' Empty MessageBase subclass; its type is its only content.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ShowReanalyzeDialogMessage
        Inherits MessageBase

    End Class
End Namespace
