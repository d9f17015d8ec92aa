' Requests the trial mode; a recipient replies by calling Execute with an IAmATrialMode, which
' runs the sender's callback.
Imports Talbelia.Astatine.CryptoStore

Namespace Messages
Public Class GetTrialModeMessage : inherits GalaSoft.MvvmLight.Messaging.NotificationMessageAction(Of IAmATrialMode)
    Sub New(callback As Action(of IAmATrialMode))
        MyBase.New("",callback)
    End Sub

End Class
End Namespace
