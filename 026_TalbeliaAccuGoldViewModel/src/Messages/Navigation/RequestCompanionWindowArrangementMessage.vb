' MessageBase subclass with no members; its type is the whole request.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class RequestCompanionWindowArrangementMessage
        Inherits MessageBase

    End Class
End Namespace
