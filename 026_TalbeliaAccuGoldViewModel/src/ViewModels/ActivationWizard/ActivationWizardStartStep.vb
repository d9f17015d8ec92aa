' Backs the wizard's first step, which offers a jump straight to the register step. The command's
' availability and the hint flag both ask the wizard whether that step is reachable. In
' ActivationWizardViewModel this means the register step already has a non-empty computer ID. The
' hint is therefore visible exactly when the jump is not possible.
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Helpers.Wizard

Namespace ViewModels.ActivationWizard

    Public Class ActivationWizardStartStep
        Inherits WizardStepViewModelBase

        Private ReadOnly _activationWizard As ActivationWizardViewModel
        Private _navigateToActivateStepCommand As RelayCommand


        Public ReadOnly Property NavigateToActivateStepCommand As RelayCommand
            Get
                Return _navigateToActivateStepCommand
            End Get
        End Property

        Public Overrides ReadOnly Property IsCancellable As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property StepTitle As String
            Get
                Return My.Resources.ViewModelResources.ActivationWizardDialog_TabTitleActivationStep
            End Get
        End Property

        Public ReadOnly Property IsUnrequestedHintVisible As Boolean
            Get
                Return Not CanNavigateToActivateStep()
            End Get
        End Property

        Public Sub New(container As INavigateAWizard, activationWizard As ActivationWizardViewModel, messenger As IMessenger)
            MyBase.New(container, messenger)
            _activationWizard = activationWizard
            ' CanExecute is delegated to the wizard on every query, so enablement follows the
            ' register step's current computer ID.
            _navigateToActivateStepCommand = New TrackingRelayCommand(AddressOf OnNavigateToActivateStep, AddressOf CanNavigateToActivateStep, "ActivationWizardViewModel", "JumpToActivationStep")
        End Sub


        Private Sub OnNavigateToActivateStep()
            ' Jumps to the register step directly, skipping the connect step.
            _activationWizard.NavigateToActivationStep()
        End Sub

        Private Function CanNavigateToActivateStep() As Boolean
            Return _activationWizard.CanNavigateToActivationStep()
        End Function

    End Class

End Namespace
