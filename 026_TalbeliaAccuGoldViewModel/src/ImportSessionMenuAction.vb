' Enables an import command only while the last reported Yukon state is not Timeout and the
' current session is not a JournalSession. Running it just broadcasts an ImportSessionMessage. The
' state is cached from YukonStateChangedMessage broadcasts, and each change re-raises
' CanExecuteChanged.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Session
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.Astatine.Yukon

Public Class ImportSessionMenuAction
    Inherits SessionMenuAction

    Private _lastYukonState As YukonState

    ''' <summary>
    ''' Subscribes to no state messages, so the cached state keeps its default value for the
    ''' object's lifetime.
    ''' </summary>
    Public Sub New(callBefore As Action, actionName As String)
        MyBase.New(callBefore, actionName)
    End Sub


    Public Sub New(callBefore As Action, actionName As String, messenger As IMessenger)
        MyBase.New(callBefore, actionName, messenger)
        messenger.Register(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)
    End Sub

    Private Sub OnStateChangedMessage(msg As YukonStateChangedMessage)
        _lastYukonState = msg.Content
        RaiseCanExecuteChanged()
    End Sub

    Protected Overrides Sub InternalExecute(parameter As Object)
        MessengerInstance.Send(New ImportSessionMessage())
    End Sub

    Protected Overrides Function InternalCanExecute(parameter As Object) As Boolean
        Return _lastYukonState <> YukonState.Timeout AndAlso TypeOf Me.Session IsNot JournalSession
    End Function
End Class
