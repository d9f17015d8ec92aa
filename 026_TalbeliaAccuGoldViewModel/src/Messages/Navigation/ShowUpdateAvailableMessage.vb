' NotificationMessageAction(Of Integer) that carries the caller's text as Notification; calling
' Execute with an Integer invokes the supplied callback.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ShowUpdateAvailableMessage
        Inherits NotificationMessageAction(Of Integer)
        Public Sub New(message As String, callback As Action(Of Integer))
            MyBase.New(message, callback)
        End Sub
    End Class
End Namespace
