' Wizard step holding a title, a cancellable flag and the user's usage-tracking opt-in choice,
' which starts as True and is bound through UsageTrackingOptIn. The statistics view model is
' stored from the constructor. Moving to the next step defers entirely to the base wizard step.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers.Wizard

Namespace ViewModels
Public Class UsageTrackingStep
    Inherits WizardStepViewModelBase

    Private ReadOnly _isCancellable As Boolean
    Private ReadOnly _stepTitle As String
    Private ReadOnly _usageStatisticsViewModel As IEnableUsageStatisticsOptInInViewModel
    Private _usageTrackingOptIn As Boolean = True

    Public Property UsageTrackingOptIn As Boolean
        Get
            Return _usageTrackingOptIn
        End Get
        Set(value As Boolean)
            ' The setter raises no change notification, so the view must drive the value rather
            ' than observe it.
            _usageTrackingOptIn = value
        End Set
    End Property

    Public Overrides ReadOnly Property IsCancellable As Boolean
        Get
            Return _isCancellable
        End Get
    End Property

    Public Overrides ReadOnly Property StepTitle As String
        Get
            Return _stepTitle
        End Get
    End Property

    Public Sub New(ByVal container As INavigateAWizard, ByVal title As String, ByVal canCancel As Boolean,
                   usageStatisticsViewModel As IEnableUsageStatisticsOptInInViewModel, messenger As IMessenger)
        MyBase.New(container, messenger)
        _stepTitle = title
        _isCancellable = canCancel
        _usageStatisticsViewModel = usageStatisticsViewModel
    End Sub

    Protected Overrides Sub OnNavigateToNextStep()
        MyBase.OnNavigateToNextStep()
    End Sub

End Class
End Namespace
