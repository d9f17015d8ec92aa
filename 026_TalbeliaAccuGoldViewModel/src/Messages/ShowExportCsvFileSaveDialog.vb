' A message pairing a path string with a callback through which a recipient returns a string; it
' records the sender and uses empty notification text.
Imports System.Windows
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
    Public Class ShowExportCsvFileSaveDialog
        Inherits NotificationMessageAction(Of [String])
        Public Sub New(ByVal sender As Object, ByVal callback As Action(Of [String]), ByVal path As String)
            MyBase.New(sender, [String].Empty, callback)
            Me.Path = path
        End Sub

        Public Property Path As String
    End Class
End Namespace
