' Plain empty class, not a MessageBase; its type is the only content.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class CloseExportSessionToExcelDialogMessage

    End Class
End Namespace
