' Payload-free MessageBase subclass; it carries only the inherited sender and target.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages

    Public Class RequestLibraryUpdateFileTransferMessage
        Inherits MessageBase

    End Class

End Namespace
