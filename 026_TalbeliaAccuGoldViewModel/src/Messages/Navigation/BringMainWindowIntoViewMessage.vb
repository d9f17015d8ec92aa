' Empty plain class, not derived from MessageBase; the type itself is the message.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class BringMainWindowIntoViewMessage
    End Class
End Namespace
