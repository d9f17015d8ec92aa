Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Helpers.Session
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Obdedex.MeasurementFramework.Session

Public Class SaveSessionMenuAction
    Inherits SessionMenuAction

    Public Sub New(callBefore As Action, actionName As String)
        MyBase.New(callBefore, actionName)
    End Sub

    Public Sub New(callBefore As Action, actionName As String, messenger As IMessenger)
        MyBase.New(callBefore, actionName, messenger)
    End Sub

    Protected Overrides Sub InternalExecute(parameter As Object)
        InternalExecuteAsync(parameter)
    End Sub

    Protected Overrides Function InternalCanExecute(parameter As Object) As Boolean
        ' Journal sessions are never saveable, whatever the measurement state or change flag.
        If TypeOf Session Is JournalSession Then
            ' In general we should prevent obsolete Journal sessions from being saved
            ' since they lack many AccuGold 3 features including robust data management.
            ' 
            ' We should only allow the editing of such sessions temporarily until
            ' Journal supports AccuGold 3 style features.
            Return False
        Else
            ' And binds looser than AndAlso: base And (Session IsNot Nothing AndAlso
            ' SessionHasChanged), so a missing session never reaches SessionHasChanged.
            Return MyBase.InternalCanExecute(parameter) And Session IsNot Nothing AndAlso Session.SessionHasChanged
        End If
    End Function

    ''' <summary>
    ''' Async Sub: an exception after the first Await bypasses the exception handler.
    ''' </summary>
    Private Async Sub InternalExecuteAsync(parameter As Object)
        ' Both messages are sent once the awaited save completes, only if it succeeded.
        If Await SessionSaver.SaveSessionOrCancelAsync(Session) Then
            MessengerInstance.Send(New SessionChangedMessage(Session))
            MessengerInstance.Send(New SessionSavedMessage(Session.FileName))
        End If
    End Sub
End Class
