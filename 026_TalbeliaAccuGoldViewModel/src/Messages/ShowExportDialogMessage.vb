' A message whose callback receives a Dialogs.ExportSettings value from whichever recipient
' handles it, with empty notification text.
Imports System.Windows
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
    Public Class ShowExportDialogMessage
        Inherits NotificationMessageAction(Of Dialogs.ExportSettings)

        Public Sub New(ByVal sender As Object, ByVal callback As Action(Of Dialogs.ExportSettings))
            MyBase.New([String].Empty, callback)
        End Sub
    End Class
End Namespace
