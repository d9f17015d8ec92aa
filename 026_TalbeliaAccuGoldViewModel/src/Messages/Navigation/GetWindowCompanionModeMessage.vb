' NotificationMessageAction(Of Boolean) with an empty notification; calling Execute with a Boolean
' invokes the sender's callback with that value.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class GetWindowCompanionModeMessage
        Inherits NotificationMessageAction(Of Boolean)

        Public Sub New(callback As Action(Of Boolean))
            MyBase.New(String.Empty, callback)
        End Sub
    End Class
End Namespace
