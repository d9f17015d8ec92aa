' A menu action that sends StartActivationWizardMessage. It is enabled or disabled once, at
' construction, and never changes afterwards.
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation

''' <summary>
''' StartActivationWizardMenuAction extends SendMessageMenuAction, canExecute is set per constructor
''' </summary>
Public Class StartActivationWizardMenuAction
    Inherits SendMessageMenuAction(Of StartActivationWizardMessage)

    Private _canExecute As Boolean

    Public Sub New(callBefore As Action, actionName As String, canExecute As Boolean)
        MyBase.New(callBefore, actionName)
        _canExecute = canExecute
    End Sub

    Protected Overrides Function InternalCanExecute(parameter As Object) As Boolean
        Return _canExecute
    End Function

End Class
