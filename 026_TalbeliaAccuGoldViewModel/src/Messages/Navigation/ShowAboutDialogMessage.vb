' Member-less MessageBase subclass; its type itself is the signal.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ShowAboutDialogMessage
        Inherits MessageBase

    End Class
End Namespace
