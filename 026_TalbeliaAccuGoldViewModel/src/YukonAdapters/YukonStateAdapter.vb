' Merges state changes from several Yukon state reporters into messenger broadcasts. Each
' StateChanged event is mapped to a YukonState through YukonStateMap and logged. It is then sent
' as a YukonStateChangedMessage and finally reported as an Online or Offline
' DeviceConnectionStateChangedMessage. _lastState is shared across all reporters, so a change is
' judged against the last state from any of them.
Imports System.Runtime.CompilerServices
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device

Namespace YukonAdapters
Public Class YukonStateAdapter : Implements IDisposable

    Private Shared ReadOnly Log As Logger = New Logger(GetType(YukonStateAdapter).FullName)
    Private ReadOnly _stateOwners As List(Of IReportAYukonState)
    Private _lastState As YukonState
    Private _disposedValue As Boolean

    Public Sub New(stateOwners As List(Of IReportAYukonState))
        _stateOwners = stateOwners
        For Each stateOwner As IReportAYukonState In _stateOwners
            AddHandler stateOwner.StateChanged, AddressOf OnStateChangedEvent
        Next
    End Sub

    Private Sub OnStateChangedEvent(sender As Object, e As YukonStateChangedEventArgs)
        Dim mappedState As YukonState = Nothing
        ' A state type missing from the map falls back to the entry for its direct base type, so
        ' an unmapped subclass of a mapped state is reported as its parent, with a warning.
        If Not YukonStateMap.[Default].ContainsKey(e.State.[GetType]()) Then
            mappedState = YukonStateMap.[Default](e.State.[GetType]().BaseType)
            Log.Log(LogLevel.Warn, "Unknown State: " & e.State.ToString())
        Else
            mappedState = YukonStateMap.[Default](e.State.[GetType]())
        End If

        LogState(mappedState)
        SendYukonStateChangedMessage(mappedState)
        ' The connection check uses the original e.State, not the mapped value.
        NotifiyConnectionSwitch(e.State)
    End Sub

    Private Sub LogState(state As YukonState)
        Dim level As LogLevel = LogLevel.Verbose
        ' Only a change from the previous state is logged at Info; repeats of the same state go to
        ' Verbose, which keeps routine updates out of normal logs.
        If _lastState <> state Then
            level = LogLevel.Info
            _lastState = state
        End If
        Log.Log(level, $"{state}")
    End Sub

    Private Shared Sub SendYukonStateChangedMessage(state As YukonState)
        Messenger.Default.Send(Of YukonStateChangedMessage)(New YukonStateChangedMessage(state))
    End Sub

    Private Shared Sub NotifiyConnectionSwitch(state As YukonStateBase)
        ' OnlineState and its subclasses count as online; every other state, including unmapped
        ' ones, is sent as Offline.
        If TypeOf state Is OnlineState Then
            Messenger.Default.Send(Of DeviceConnectionStateChangedMessage)(New DeviceConnectionStateChangedMessage(ConnectionStatus.Online))
        Else
            Messenger.Default.Send(Of DeviceConnectionStateChangedMessage)(New DeviceConnectionStateChangedMessage(ConnectionStatus.Offline))
        End If
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then
            If disposing AndAlso _stateOwners IsNot Nothing Then
                For Each stateOwner As IReportAYukonState In _stateOwners
                    RemoveHandler stateOwner.StateChanged, AddressOf OnStateChangedEvent
                Next
            End If
        End If
        _disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
End Namespace
