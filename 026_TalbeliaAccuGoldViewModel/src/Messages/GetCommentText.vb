' A message carrying a callback through which a recipient hands back a string; the notification
' text is always empty.
Imports System.Windows
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
	Public Class GetCommentText
		Inherits NotificationMessageAction(Of [String])
        Public Sub New(ByVal sender As Object, ByVal callback As Action(Of [String]))
            MyBase.New([String].Empty, callback)
        End Sub

    End Class
End Namespace
