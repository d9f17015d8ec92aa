' Always-enabled menu command that sends a freshly constructed message of type T; the New
' constraint allows the parameterless construction.
Imports GalaSoft.MvvmLight.Threading
Imports GalaSoft.MvvmLight.Messaging
Imports GalaSoft.MvvmLight

Public Class SendMessageMenuAction(Of T As {MessageBase, New})
    Inherits MenuAction

    Public Sub New(callBefore As Action, actionName As String)
        MyBase.New(callBefore, actionName)
    End Sub

    Public Sub New(callBefore As Action, actionName As String, messenger As IMessenger)
        MyBase.New(callBefore, actionName, messenger)
    End Sub

    Protected Overrides Sub InternalExecute(parameter As Object)
        ' Sends through Messenger.Default, not the messenger given to the constructor.
        Messenger.Default.Send(Of T)(New T())
    End Sub

    Protected Overrides Function InternalCanExecute(parameter As Object) As Boolean
        Return True
    End Function
End Class
