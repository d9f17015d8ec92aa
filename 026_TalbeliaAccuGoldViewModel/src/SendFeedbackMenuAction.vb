' Menu command that hands the feedback link from the view model resources to an injected process
' starter when it runs. The pre-call action, exception handler and name go unchanged to the
' MenuAction base.
Imports Talbelia.AccuGold.ViewModel.Helpers

Public Class SendFeedbackMenuAction
    Inherits MenuAction

    Private ReadOnly _processStarter As IStartAProcess
    Public Sub New(ByVal processStarter As IStartAProcess, ByVal callBefore As System.Action, ByVal exceptionHandler As Action(Of Exception), ByVal actionName As String)
        MyBase.New(callBefore, exceptionHandler, actionName)
        _processStarter = processStarter
    End Sub

    Protected Overrides Sub InternalExecute(ByVal parameter As Object)
        _processStarter.Start(My.Resources.ViewModelResources.TalbeliaFeedbackLink)
    End Sub

    ''' <summary>
    ''' Always enabled, whatever the parameter or state.
    ''' </summary>
    Protected Overrides Function InternalCanExecute(ByVal parameter As Object) As Boolean
        Return True
    End Function
End Class
