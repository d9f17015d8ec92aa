' Always-enabled menu command that turns the command parameter into a message through the supplied
' factory and sends it on Messenger.Default.
Imports GalaSoft.MvvmLight.Messaging

Public Class SendMessageWithParameterMenuAction(Of T As GenericMessage(Of String))
    Inherits MenuAction

    Private ReadOnly _messageFactory As Func(Of Object, T)

    Public Sub New(callBefore As Action, actionName As String, messageFactory As Func(Of Object, T))
        MyBase.New(callBefore, actionName)
        _messageFactory = messageFactory
    End Sub

    Protected Overrides Sub InternalExecute(parameter As Object)
        ' The factory receives whatever command parameter the binding supplies, Nothing included.
        Messenger.Default.Send(_messageFactory(parameter))
    End Sub

    Protected Overrides Function InternalCanExecute(parameter As Object) As Boolean
        Return True
    End Function
End Class
