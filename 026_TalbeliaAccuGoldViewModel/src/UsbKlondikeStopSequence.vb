' Wraps another stop sequence. Execute runs it, waits one second, raises StateChanged with a
' StoppingKlondikeServiceState, then waits two more seconds. The call therefore blocks for about
' three seconds beyond the inner sequence.
Imports System.Threading
Imports Talbelia.Klondike.KlondikeClient.Contracts

Public Class UsbKlondikeStopSequence
  Implements ICanBeExecuted
  Implements IReportAKlondikeState

  Private ReadOnly _clientStopSequence As ICanBeExecuted

  Public Sub New(ByVal clientStopSequence As ICanBeExecuted)
    _clientStopSequence = clientStopSequence
  End Sub

  Public Sub Execute() Implements ICanBeExecuted.Execute
    _clientStopSequence.Execute()
    Thread.Sleep(TimeSpan.FromSeconds(1))
    RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(New StoppingKlondikeServiceState()))
    Thread.Sleep(TimeSpan.FromSeconds(2))
  End Sub

  Public Event StateChanged(sender As Object, e As KlondikeStateChangedEventArgs) Implements IReportAKlondikeState.StateChanged
End Class
