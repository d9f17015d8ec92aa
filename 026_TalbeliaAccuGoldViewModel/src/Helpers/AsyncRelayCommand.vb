' Wraps an asynchronous delegate as an ICommand that reports itself unavailable while the delegate
' runs. Execute sets a busy flag, raises CanExecuteChanged, and runs the delegate on the thread
' pool. It clears the flag in Finally, so the command becomes available again even after an
' exception. An optional callback receives the task when it faults, and any other failure is
' logged as a warning rather than escaping Execute.
Imports System.Windows.Input
Imports Obdedex.LogWrapper
Imports Obdedex.LogWrapper.Base

Namespace Helpers
Public Class AsyncRelayCommand
    Implements ICommand

    Private Shared ReadOnly Log As Obdedex.LogWrapper.Logger = New Obdedex.LogWrapper.Logger("AccuGold.ViewModel.Helpers.AsyncRelayCommand")
    Private ReadOnly _action As Func(Of Task)
    Private ReadOnly _continueWithOnFaulted As Action(Of Task)
    Private _updateInProgress As Boolean

    Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

    Public Sub New(action As Func(Of Task))
        _action = action
    End Sub

    Public Sub New(action As Func(Of Task), continueWithOnFaulted As Action(Of Task))
        _action = action
        _continueWithOnFaulted = continueWithOnFaulted
    End Sub

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Return Not _updateInProgress
    End Function

    Private Sub RaiseCanExecuteChanged()
        RaiseEvent CanExecuteChanged(Me, New EventArgs())
    End Sub

    Public Async Sub Execute(parameter As Object) Implements ICommand.Execute
        Try
            _updateInProgress = True
            RaiseCanExecuteChanged()
            If _continueWithOnFaulted IsNot Nothing Then
                ' Task.Run unwraps the Func(Of Task), so the continuation sees the delegate's own
                ' task. A faulted task goes to the callback, which observes the exception, so the
                ' exception is not rethrown here.
                Await Task.Run(_action).ContinueWith(Sub(t)
                                                         If t.IsFaulted Then
                                                             _continueWithOnFaulted(t)
                                                         Else
                                                             ' For a canceled task this rethrows the
                                                             ' cancellation, which reaches the Catch below and is
                                                             ' logged.
                                                             t.GetAwaiter().GetResult()
                                                         End If
                                                     End Sub)
            Else
                Await Task.Run(_action)
            End If
        Catch ex As Exception
            Log.Warn("Could not execute command.", ex)
        Finally
            _updateInProgress = False
            RaiseCanExecuteChanged()
        End Try
    End Sub
End Class
End Namespace
