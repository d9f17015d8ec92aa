Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Messages
Imports GalaSoft.MvvmLight.Messaging

Namespace Toast
Partial Public Class ToastTrialModeExpired
    Inherits ToastWarning

End Class
End Namespace
