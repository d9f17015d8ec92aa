' Subscribes to the StateChanged event of every state reporter it is given and republishes each
' change on the default messenger. Each event's concrete state type is mapped to a KlondikeState.
' That state is logged and sent as a KlondikeStateChangedMessage. Finally the raw state is reduced
' to an online or offline DeviceConnectionStateChangedMessage, always in that order. The owner
' list is kept so that Dispose can detach from the same reporters.
Imports System.Collections.Generic
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Klondike
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Obdedex.LogWrapper

Namespace Klondike

  ''' <summary>
  ''' Adapter for catching state changes from the operators
  ''' </summary>
  Public Class StateAdapter
    Implements IDisposable
    Private Shared ReadOnly Log As Obdedex.LogWrapper.Logger = New Obdedex.LogWrapper.Logger(GetType(StateAdapter).FullName)

    Private ReadOnly _stateOwners As List(Of IReportAKlondikeState)
    ''' <summary>
    ''' The last mapped state, used only to choose the log level.
    ''' </summary>
    Private _lastState As KlondikeState
    Private disposedValue As Boolean ' Dient zur Erkennung redundanter Aufrufe.


    Public Sub New(ByVal stateOwners As List(Of IReportAKlondikeState))
      _stateOwners = stateOwners
      For Each owner In _stateOwners
        AddHandler owner.StateChanged, AddressOf OnStateChangedEvent
      Next
    End Sub

    Private Sub OnStateChangedEvent(sender As Object, e As KlondikeStateChangedEventArgs)
      Dim state As KlondikeState = KlondikeState.Offline
      ' The fallback checks only the direct base type, one level up. For example, a
      ' StoppingKlondikeServiceState missing from the map resolves through ConnectingState if the
      ' map holds that type. A warning is logged for every type not mapped directly, even when its
      ' base type resolves it. If neither lookup matches, the state stays Offline.
      If Not KlondikeStateMap.[Default].ContainsKey(e.[State].GetType()) Then
        If KlondikeStateMap.[Default].ContainsKey(e.[State].GetType().BaseType) Then
          state = KlondikeStateMap.[Default](e.[State].GetType().BaseType)
        End If
        Log.Log(LogLevel.Warning, "Unknown State: " & e.[State].ToString())
      Else
        state = KlondikeStateMap.[Default](e.[State].GetType())
      End If

      LogState(state)
      SendKlondikeStateChangedMessage(state)
      NotifiyConnectionSwitch(e.State)

    End Sub

    Private Sub LogState(ByVal state As KlondikeState)
      Dim finalLogLevel As LogLevel = LogLevel.Debug
      ' Repeats of the same state log at Debug. A change logs at Info and becomes the new last
      ' state.
      If _lastState <> state Then
        finalLogLevel = LogLevel.Info
        _lastState = state
      End If
      Log.Log(finalLogLevel, String.Format("{0}", state.ToString()))
    End Sub

    Private Shared Sub SendKlondikeStateChangedMessage(ByVal state As KlondikeState)
      Messenger.Default.Send(New KlondikeStateChangedMessage(state))
    End Sub

    Private Shared Sub NotifiyConnectionSwitch(state As KlondikeStateBase)
      ' Only ConnectedState, or a subclass of it, sends Online. Every other reported state type
      ' sends Offline.
      If TypeOf state Is ConnectedState Then
        Dim deviceNowOnlineMessage As DeviceConnectionStateChangedMessage = New DeviceConnectionStateChangedMessage(ConnectionStatus.Online)
        Messenger.Default.Send(deviceNowOnlineMessage)
      Else
        Dim deviceNowOnlineMessage As DeviceConnectionStateChangedMessage = New DeviceConnectionStateChangedMessage(ConnectionStatus.Offline)
        Messenger.Default.Send(deviceNowOnlineMessage)
      End If
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then
          If _stateOwners IsNot Nothing Then
            For Each owner In _stateOwners
              RemoveHandler owner.StateChanged, AddressOf OnStateChangedEvent
            Next
          End If
        End If
      End If
      Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
  End Class
End Namespace
