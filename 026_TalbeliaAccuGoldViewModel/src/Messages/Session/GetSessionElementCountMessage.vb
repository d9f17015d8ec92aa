' NotificationMessageAction(Of Integer) with an empty notification; calling Execute passes an
' Integer back through the callback.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class GetSessionElementCountMessage
        Inherits NotificationMessageAction(Of Integer)
        Public Sub New(callback As Action(Of Integer))
            MyBase.New(String.Empty, callback)
        End Sub
    End Class
End Namespace
