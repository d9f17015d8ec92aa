' Shared base for session menu commands. It tracks the current session and the last device state
' from messenger broadcasts, and refreshes command availability whenever either may have changed.
' Subclasses add their own conditions on top of InternalCanExecute, which by itself blocks only
' while a measurement is running.
Imports GalaSoft.MvvmLight.Messaging

Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Obdedex.MeasurementFramework.Session
Imports GalaSoft.MvvmLight.Threading

' Provide base class for all session command that mostly can share the same CanExecute routine
Partial Public MustInherit Class SessionMenuAction
    Inherits MenuAction

    ''' <summary>
    ''' Set only from session-changed and measurement-removed messages, and Nothing until the first
    ''' of those arrives.
    ''' </summary>
    Private _session As MeasurementSession
    Protected ReadOnly Property Session As MeasurementSession
        Get
            Return _session
        End Get
    End Property

    ''' <summary>
    ''' The last state broadcast, compared against MeasurementRunning to block session actions
    ''' during a measurement.
    ''' </summary>
    Private _lastYukonState As YukonState
    Public Sub New(callBefore As Action, actionName As String)
        Me.New(callBefore, actionName, Messenger.Default)
    End Sub

    Public Sub New(callBefore As Action, actionName As String, messenger As IMessenger)
        MyBase.New(callBefore, actionName, messenger)
        ' Registers on the messenger passed in, so every subclass listens for the same six message
        ' types.
        messenger.Register(Of YukonStateChangedMessage)(Me, AddressOf OnStateChangedMessage)
        messenger.Register(Of SessionChangedMessage)(Me, AddressOf OnSessionChanged)
        messenger.Register(Of MeasurementAddedToSessionMessage)(Me, AddressOf OnMeasurementAdded)
        messenger.Register(Of MeasurementRemovedFromSessionMessage)(Me, AddressOf OnMeasurementRemoved)
        messenger.Register(Of SessionTitleChangedMessage)(Me, AddressOf OnSessionTitleChanged)
        messenger.Register(Of CurrentMeasurementRenewed)(Me, AddressOf OnCurrentMeasurementRenewed)
    End Sub

    ' Everyone needs refreshed of UI state once yukon state has changed
    Private Sub OnStateChangedMessage(msg As YukonStateChangedMessage)
        _lastYukonState = msg.Content
        RaiseCanExecuteChanged()
    End Sub

    Private Sub OnSessionChanged(message As SessionChangedMessage)
        _session = message.Content
        RaiseCanExecuteChanged()
    End Sub

    ''' <summary>
    ''' Only availability is refreshed; the session reference stays as it was.
    ''' </summary>
    Private Sub OnMeasurementAdded(message As MeasurementAddedToSessionMessage)
        RaiseCanExecuteChanged()
    End Sub

    Private Sub OnMeasurementRemoved(message As MeasurementRemovedFromSessionMessage)
        ' Takes the session carried by the removal message, which keeps the reference current.
        _session = message.Session
        RaiseCanExecuteChanged()
    End Sub

    Private Sub OnSessionTitleChanged(obj As SessionTitleChangedMessage)
        RaiseCanExecuteChanged()
    End Sub

    Private Sub OnCurrentMeasurementRenewed(obj As CurrentMeasurementRenewed)
        ' Marshals the refresh onto the UI thread, and runs it directly when already on that
        ' thread.
        DispatcherHelper.CheckBeginInvokeOnUI(AddressOf RaiseCanExecuteChanged)
    End Sub

    Protected Overrides Function InternalCanExecute(parameter As Object) As Boolean
        ' dont take actions while measuring
        Return _lastYukonState <> YukonState.MeasurementRunning
    End Function
End Class
