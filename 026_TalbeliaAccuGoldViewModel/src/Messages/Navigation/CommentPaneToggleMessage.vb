' Two empty plain classes whose distinct types act as separate show and hide signals.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Navigation

    Public Class ShowCommentPaneMessage
    End Class

    Public Class HideCommentPaneMessage
    End Class
End Namespace
