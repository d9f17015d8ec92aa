' Shows the ToastBase given as Content; ActivateMainWindow and CloseMenu default to True unless
' the sender clears them.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Toast

Namespace Messages
Public Class ShowToastMessage
    Inherits GenericMessage(Of ToastBase)

    Public Property ActivateMainWindow As Boolean = True
    Public Property CloseMenu As Boolean = True

    Public Sub New(toast As ToastBase)
        MyBase.New(toast)
    End Sub

End Class

End Namespace
