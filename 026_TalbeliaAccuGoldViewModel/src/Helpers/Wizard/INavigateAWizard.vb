Imports GalaSoft.MvvmLight.CommandWpf

Namespace Helpers.Wizard
  ''' <summary>
  ''' Each step passes itself as source, so the navigation methods can decide from the step being
  ''' left.
  ''' </summary>
  Public Interface INavigateAWizard

    ''' <summary>
    ''' Implementation executed inside method shall call the parent's method, too.
    ''' </summary>
    Sub CancelWizard()


    ''' <summary>
    ''' Returns Boolean, unlike the step checks below, which return Object.
    ''' </summary>
    Function CanCancelWizard() As Boolean

#Region "PreviousStep"

    ''' <summary>
    ''' It describes the skipping condition to enter step. It applies only the child view model is a wizard step
    ''' Normally all the children pass the wizard execution path by default in the preceding order.
    ''' Then in normal case it returns true. It is to known when the next step should be displayed on the screen.
    ''' Return true or a result similar to true - PredicateResult. There can be an error message if the result is false.
    ''' The result is easy for declarative outer conditions.
    ''' If there is not the sourceStep is left, this method should return false.
    ''' </summary>
    ''' <returns>The default implementation is returning true. Therefore it does not break the Wizard</returns>
    Function CanNavigateToPreviousStep(source As WizardStepViewModelBase) As Object

    ''' <summary>
    ''' CanNavigateToPreviousStep returns Object, not Boolean, so callers must interpret its result
    ''' before calling this.
    ''' </summary>
    Sub NavigateToPreviousStep(source As WizardStepViewModelBase)

#End Region

#Region "NextStep"

    ''' <summary>
    ''' It describes the skipping condition to enter step that is outer to the step itself.
    ''' It applies only the child view model is a wizard step
    ''' Normally all the children pass the wizard execution path by default.
    ''' Then in normal case it returns true. It is to decide when the next step should be displayed on the screen.
    ''' </summary>
    ''' <returns>Return true or a result similar to true - PredicateResult. There can be an error message if the result is false.
    ''' The result is easy for declarative outer conditions.
    ''' If there is not the sourceStep is left, this method should return false.</returns>
    Function CanNavigateToNextStep(source As WizardStepViewModelBase) As Object

    ''' <summary>
    ''' CanNavigateToNextStep also returns Object, so callers must interpret its result before
    ''' calling this.
    ''' </summary>
    Sub NavigateToNextStep(source As WizardStepViewModelBase)

#End Region

  End Interface
End Namespace
