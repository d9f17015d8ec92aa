Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Messages
Imports GalaSoft.MvvmLight.Messaging

Namespace Toast
Partial Public Class ToastTrialModeExpired
    Inherits ToastWarning

    ''' <summary>
    ''' The trial has no measurements left: the primary action opens the activation wizard.
    ''' </summary>
    Public Sub New(messenger As IMessenger)
        MyBase.New(My.Resources.ViewModelResources.Toast_TrialNotification_Title, My.Resources.ViewModelResources.Toast_TrialNotification_Message,
                   Sub() messenger.Send(New ShowActivationWizardMessage()), My.Resources.ViewModelResources.Toast_TrialNotification_PrimaryAction)
    End Sub
End Class
End Namespace
