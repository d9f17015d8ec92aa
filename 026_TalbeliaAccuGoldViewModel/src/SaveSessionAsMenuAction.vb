' Save-as menu command for the current session, enabled while no measurement is running and a
' session is known.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers.Session
Imports Talbelia.AccuGold.ViewModel.Messages.Session

Public Class SaveSessionAsMenuAction
    Inherits SessionMenuAction

    Public Sub New(callBefore As Action, actionName As String)
        MyBase.New(callBefore, actionName)
    End Sub

    Public Sub New(callBefore As Action, actionName As String, messenger As IMessenger)
        MyBase.New(callBefore, actionName, messenger)
    End Sub

    Protected Overrides Sub InternalExecute(parameter As Object)
        ' Starts the async save without awaiting it. Execute therefore returns before the save
        ' finishes, and later exceptions do not pass through the base Execute handler.
        InternalExecuteAsync(parameter)
    End Sub

    Protected Overrides Function InternalCanExecute(parameter As Object) As Boolean
        Return MyBase.InternalCanExecute(parameter) And Session IsNot Nothing
    End Function

    Private Async Sub InternalExecuteAsync(parameter As Object)
        If Await SessionSaver.SaveSessionAsOrCancelAsync(Session, "") Then
            ' Announcing the session again lets the listening session commands refresh their
            ' state.
            MessengerInstance.Send(New SessionChangedMessage(Session))
            MessengerInstance.Send(New SessionSavedMessage(Session.FileName))
        End If
    End Sub
End Class
