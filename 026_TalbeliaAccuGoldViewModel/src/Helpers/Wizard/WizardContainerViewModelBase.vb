' Base class for a wizard. It keeps its steps in a CollectionView and moves the current item in
' answer to the steps' commands. InitSteps must be called before any navigation or cancel check,
' because every one of those methods reads _steps. Moving forward from the last step cancels the
' wizard when that step is cancellable. Derived classes supply CancelWizard and Init.
Imports System.Windows.Data
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper

Namespace Helpers.Wizard
    Public MustInherit Class WizardContainerViewModelBase
        Inherits ViewModelBase
        Implements INavigateAWizard

        ''' <summary>
        ''' Its current item is the active step. Navigation moves that position relative to the step
        ''' that asks.
        ''' </summary>
        Private _steps As CollectionView
        Private Shared ReadOnly _log As Logger = New Logger()

        Public ReadOnly Property Steps As CollectionView
            Get
                Return _steps
            End Get
        End Property

        Protected Sub New(messenger As IMessenger)
            MyBase.New(messenger)
        End Sub

        Public Sub InitSteps(stepList As IEnumerable(Of WizardStepViewModelBase))
            ' A new CollectionView starts with its first item as current when the list is not
            ' empty.
            _steps = New CollectionView(stepList)
        End Sub

        Public Function CanCancelWizard() As Boolean Implements INavigateAWizard.CanCancelWizard
            ' Whether cancelling is allowed comes from the current step, not from the step that
            ' asks.
            Dim currentWizardStep As WizardStepViewModelBase = _steps.CurrentItem

            Return currentWizardStep.IsCancellable
        End Function

        Public Function CanNavigateToPreviousStep(source As WizardStepViewModelBase) As Object Implements INavigateAWizard.CanNavigateToPreviousStep
            Dim index As Integer = _steps.IndexOf(source)
            ' Only the step at index 0 is blocked. The Boolean is returned as Object and converted
            ' back wherever it is used in a condition.
            Return (index <> 0)
        End Function

        Public Sub NavigateToPreviousStep(source As WizardStepViewModelBase) Implements INavigateAWizard.NavigateToPreviousStep
            _log.Log(LogLevel.Method, "Enter")
            If CanNavigateToPreviousStep(source) Then
                ' Moves to the position just before the asking step, not before the current item.
                _steps.MoveCurrentToPosition((_steps.IndexOf(source) - 1))
            End If
        End Sub

        Public Function CanNavigateToNextStep(source As WizardStepViewModelBase) As Object Implements INavigateAWizard.CanNavigateToNextStep
            If source Is Nothing Then
                Throw New ArgumentNullException("source")
            End If

            Dim result As Boolean = True

            ' Next is blocked only on a last step that cannot be cancelled. On a cancellable last
            ' step, Next finishes the wizard by cancelling it.
            If IsLast(source) AndAlso Not source.IsCancellable Then
                result = False
            End If

            Return result
        End Function

        Private Function IsLast(source As WizardStepViewModelBase) As Boolean
            Dim index As Integer

            index = _steps.IndexOf(source)

            ' For example, with 3 steps, index 2 is at least 2, so that step is last.
            Return (index >= (_steps.Count - 1))
        End Function

        Public Sub NavigateToNextStep(source As WizardStepViewModelBase) Implements INavigateAWizard.NavigateToNextStep
            _log.Log(LogLevel.Method, "Enter")
            If source Is Nothing Then
                Throw New ArgumentNullException("source")
            End If

            If Not IsLast(source) Then
                Dim index = _steps.IndexOf(source)
                _steps.MoveCurrentToPosition(index + 1)
                Dim currentStep As WizardStepViewModelBase = _steps.CurrentItem
                ' Tells the step that just became current that it was entered.
                currentStep.IsSelected()
            ElseIf source.IsCancellable Then
                ' On a non-cancellable last step, NavigateToNextStep does nothing.
                CancelWizard()
            End If
        End Sub

        Public MustOverride Sub CancelWizard() Implements INavigateAWizard.CancelWizard

        Protected MustOverride Sub Init()
    End Class
End Namespace
