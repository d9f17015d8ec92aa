' Payload-free MessageBase subclass; it carries only the inherited sender and target.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class ExportCurrentSessionToFileMessage
        Inherits MessageBase

    End Class
End Namespace
