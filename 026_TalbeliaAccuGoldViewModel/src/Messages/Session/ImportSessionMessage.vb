' Empty MessageBase subclass; its type alone is the signal.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class ImportSessionMessage
        Inherits MessageBase
    End Class

End Namespace
