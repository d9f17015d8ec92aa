Option Strict On
Option Explicit On
Option Infer Off

Imports Talbelia.Klondike.KlondikeClient.Contracts

''' <summary>
''' Re-raises the client's state changes on the UI thread, with this proxy as sender instead of
''' the client.
''' </summary>
Public Class KlondikeStateDispatcherProxy
  Implements IReportAKlondikeState
  Implements IDisposable

  Private ReadOnly _client As IReportAKlondikeState
  Public Event StateChanged As EventHandler(Of KlondikeStateChangedEventArgs) Implements IReportAKlondikeState.StateChanged

  ''' <summary>
  ''' client must not be Nothing. Until Dispose is called, its handler keeps this proxy reachable.
  ''' </summary>
  Public Sub New(client As IReportAKlondikeState)
    _client = client
    AddHandler _client.StateChanged, AddressOf OnClientStateChanged
  End Sub

  Private Sub OnClientStateChanged(sender As Object, e As KlondikeStateChangedEventArgs)
    ' Off the UI thread the raise is queued, so listeners see it after the client has already
    ' moved on.
    GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseStateChangedEvent(e))
  End Sub

  Private Sub RaiseStateChangedEvent(e As KlondikeStateChangedEventArgs)
    RaiseEvent StateChanged(Me, e)
  End Sub

#Region "IDisposable Support"
  Private _disposedValue As Boolean ' To detect redundant calls

  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not _disposedValue Then
      If disposing Then
        RemoveHandler _client.StateChanged, AddressOf OnClientStateChanged
      End If
    End If
    _disposedValue = True
  End Sub

  ' This code added by Visual Basic to correctly implement the disposable pattern.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Dispose(True)
  End Sub
#End Region

End Class
