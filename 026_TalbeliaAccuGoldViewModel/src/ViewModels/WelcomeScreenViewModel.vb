' Two-step welcome wizard: the first step cannot be cancelled and the second can. Cancelling sends
' CloseWelcomeScreenMessage for a listener to close the screen.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers.Wizard
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels
Public Class WelcomeScreenViewModel
    Inherits WizardContainerViewModelBase

    Private ReadOnly _usageStatisticsViewModel As IEnableUsageStatisticsOptInInViewModel

    Public Sub New(ByVal usageStatisticsViewModel As IEnableUsageStatisticsOptInInViewModel, messenger As IMessenger)
        MyBase.New(messenger)
        _usageStatisticsViewModel = usageStatisticsViewModel
        ' Init runs after the base constructor, so MessengerInstance is already set when the steps
        ' are built.
        Init()
    End Sub

    Protected Overrides Sub Init()
        InitSteps({
                  New WelcomeScreenStep(Me, "First", WelcomeScreenImageSource.First, False, MessengerInstance),
                   New WelcomeScreenStep(Me, "Second", WelcomeScreenImageSource.Second, True, MessengerInstance)
                  })
    End Sub

    ''' <summary>
    ''' Only sends the close message; the wizard itself keeps no cancelled state.
    ''' </summary>
    Public Overrides Sub CancelWizard()
        MessengerInstance.Send(Of CloseWelcomeScreenMessage)(New CloseWelcomeScreenMessage())
    End Sub

End Class
End Namespace
