' Wraps a session controller so that every start is announced first. Start raises StateChanged
' with a StartingKlondikeServiceState, blocks the calling thread for three seconds, and only then
' starts the wrapped session. Stop passes straight through. A listener such as StateAdapter can
' therefore publish the starting state before the wrapped session begins.
Imports System.Threading
Imports Talbelia.Klondike.KlondikeClient
Imports Talbelia.Klondike.KlondikeClient.Contracts

Public Class UsbKlondikeClientProxy
  Implements Contracts.IControlAKlondikeSession
  Implements Contracts.IReportAKlondikeState
  Implements IDisposable

  Private Shared ReadOnly Log As Obdedex.LogWrapper.Logger = New Obdedex.LogWrapper.Logger(GetType(UsbKlondikeClientProxy).FullName)
  Private ReadOnly _sessionController As Contracts.IControlAKlondikeSession
  Private disposedValue As Boolean ' Dient zur Erkennung redundanter Aufrufe.

  Public Sub New(ByVal sessionController As Contracts.IControlAKlondikeSession)
    _sessionController = sessionController
  End Sub

  Public Sub Start() Implements Contracts.IControlAKlondikeSession.Start
    ' The event runs synchronously on the caller's thread, so all handlers finish before the
    ' three-second wait begins. With no subscribers, nothing is raised.
    RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(New StartingKlondikeServiceState()))
    Thread.Sleep(TimeSpan.FromSeconds(3))
    _sessionController.Start()
  End Sub

  Public Sub [Stop]() Implements Contracts.IControlAKlondikeSession.Stop
    _sessionController.Stop()
  End Sub

  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
    End If
    Me.disposedValue = True
  End Sub


#Region "IDisposable Support"
  ' Diesen Code hinzufügen, um das Dispose-Muster richtig zu implementieren.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Ändern Sie diesen Code nicht. Fügen Sie Bereinigungscode in Dispose(disposing As Boolean) weiter oben ein.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

  Public Event StateChanged(sender As Object, e As Contracts.KlondikeStateChangedEventArgs) Implements Contracts.IReportAKlondikeState.StateChanged

End Class
