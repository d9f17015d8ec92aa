' Base class for one wizard page. It exposes previous, next and cancel commands whose actions and
' can-execute checks call the navigation service, passing the step itself. A derived step can run
' its own work before moving on by overriding OnNavigateToNextStep. It can add a condition to Next
' through CanNavigateToNextStep, which is combined with the container's answer. The container
' calls IsSelected after the step becomes current. Dispose drops the reference to the service.
Imports System.ComponentModel
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging

Namespace Helpers.Wizard

    Public MustInherit Class WizardStepViewModelBase
        Inherits ViewModelBase
        Implements IDisposable

        ''' <summary>
        ''' Not ReadOnly because Dispose sets it to Nothing.
        ''' </summary>
        Private _wizardNavigationService As INavigateAWizard
        Private ReadOnly _navigateToPreviousStepCommand As RelayCommand
        Private ReadOnly _navigateToNextStepCommand As RelayCommand
        Private ReadOnly _cancelWizardCommand As RelayCommand
        Private _disposedValue As Boolean

        Public MustOverride ReadOnly Property StepTitle As String

        Public MustOverride ReadOnly Property IsCancellable As Boolean

        Public ReadOnly Property NavigateToPreviousStepCommand As RelayCommand
            Get
                Return _navigateToPreviousStepCommand
            End Get
        End Property

        Public ReadOnly Property NavigateToNextStepCommand As RelayCommand
            Get
                Return _navigateToNextStepCommand
            End Get
        End Property

        Public ReadOnly Property CancelWizardCommand As RelayCommand
            Get
                Return _cancelWizardCommand
            End Get
        End Property

        Public Sub New(wizardNavigationService As INavigateAWizard, messenger As IMessenger)
            MyBase.New(messenger)
            _wizardNavigationService = wizardNavigationService
            _navigateToPreviousStepCommand = New RelayCommand(AddressOf OnNavigateToPreviousStep, AddressOf CanNavigateToPreviousStep)
            _navigateToNextStepCommand = New RelayCommand(AddressOf OnNavigateToNextStepInternally, AddressOf CanNavigateToNextStepInternally)
            _cancelWizardCommand = New RelayCommand(AddressOf OnCancelWizard, AddressOf CanCancelWizard)
        End Sub

        Private Sub OnNavigateToPreviousStep()
            _wizardNavigationService.NavigateToPreviousStep(Me)
        End Sub

        Private Function CanNavigateToPreviousStep() As Boolean
            ' The service returns Object, which is converted to Boolean here.
            Return _wizardNavigationService.CanNavigateToPreviousStep(Me)
        End Function

        Private Sub OnNavigateToNextStepInternally()
            ' The hook runs before the container moves, while this step is still the current item.
            OnNavigateToNextStep()
            _wizardNavigationService.NavigateToNextStep(Me)
        End Sub

        Protected Overridable Sub OnNavigateToNextStep()
        End Sub

        Private Function CanNavigateToNextStepInternally() As Boolean
            ' And evaluates both sides every time, so the derived check runs even when the
            ' container already refuses.
            Return _wizardNavigationService.CanNavigateToNextStep(Me) And CanNavigateToNextStep()
        End Function

        Protected Overridable Function CanNavigateToNextStep() As Boolean
            Return True
        End Function

        Private Sub OnCancelWizard()
            _wizardNavigationService.CancelWizard()
        End Sub

        Private Function CanCancelWizard() As Boolean
            Return _wizardNavigationService.CanCancelWizard()
        End Function

        ''' <summary>
        ''' The container calls this after moving forward onto this step.
        ''' </summary>
        Public Overridable Sub IsSelected()
        End Sub

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _disposedValue Then
                If disposing Then
                    ' Only disposal through Dispose() clears the reference, and _disposedValue
                    ' turns repeated calls into no-ops.
                    _wizardNavigationService = Nothing
                End If

                _disposedValue = True
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(disposing:=True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
