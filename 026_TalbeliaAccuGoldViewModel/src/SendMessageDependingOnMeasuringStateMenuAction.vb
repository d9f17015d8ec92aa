' Menu action on SendMessageMenuAction(Of T) whose availability follows the last reported Yukon
' state. It is unavailable while that state is Timeout, and each state message updates the cache
' and re-raises CanExecuteChanged.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Astatine.Yukon

Public Class SendMessageDependingOnMeasuringStateMenuAction(Of T As {MessageBase, New})
    Inherits SendMessageMenuAction(Of T)

    Private _lastYukonState As YukonState

    Public Sub New(callBefore As Action, actionName As String)
        ' Falls back to the default messenger, so both constructors subscribe to state changes.
        Me.New(callBefore, actionName, Messenger.Default)
    End Sub

    Public Sub New(callBefore As Action, actionName As String, messenger As IMessenger)
        MyBase.New(callBefore, actionName, messenger)
        messenger.Register(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)
    End Sub

    Private Sub OnStateChangedMessage(msg As YukonStateChangedMessage)
        _lastYukonState = msg.Content
        RaiseCanExecuteChanged()
    End Sub

    Protected Overrides Function InternalCanExecute(parameter As Object) As Boolean
        Return _lastYukonState <> YukonState.Timeout
    End Function
End Class
