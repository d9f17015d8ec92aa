Imports GalaSoft.MvvmLight.Threading
Imports GalaSoft.MvvmLight.Messaging
Imports GalaSoft.MvvmLight

''' <summary>
''' Always enabled; each execution sends a new default-constructed T on Messenger.Default and
''' ignores the parameter.
''' </summary>
Public Class SendMessageMenuAction(Of T As {MessageBase, New})
    Inherits MenuAction

    Protected Overrides Sub InternalExecute(parameter As Object)
        Messenger.Default.Send(Of T)(New T())
    End Sub

    Protected Overrides Function InternalCanExecute(parameter As Object) As Boolean
        Return True
    End Function
End Class
