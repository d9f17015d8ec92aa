' NotificationMessageWithCallback with an empty notification string; calling Execute on it invokes
' the supplied delegate dynamically.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ApplicationIsAboutToCloseMessage
        Inherits NotificationMessageWithCallback

        Public Sub New(callback As [Delegate])
            MyBase.New("", callback)
        End Sub
    End Class
End Namespace
