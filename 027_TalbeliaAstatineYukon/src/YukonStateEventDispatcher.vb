Imports GalaSoft.MvvmLight.Threading
Imports Talbelia.Yukon.YukonClient.Contracts

''' <summary>
''' Re-raises the client's state changes on the UI thread with this object as sender.
''' DispatcherHelper must be initialized before the first event.
''' </summary>
Public Class YukonStateEventDispatcher
  Implements IReportAYukonState
  Implements IDisposable

  Private ReadOnly _client As IReportAYukonState
  Public Event StateChanged As EventHandler(Of YukonStateChangedEventArgs) Implements IReportAYukonState.StateChanged
  Private _disposedValue As Boolean

  Public Sub New(client As IReportAYukonState)
    _client = client
    ' Subscribing here means the client's delegate list keeps this object alive until Dispose.
    AddHandler _client.StateChanged, AddressOf OnStateChanged
  End Sub

  Private Sub OnStateChanged(sender As Object, e As YukonStateChangedEventArgs)
    ' Executes immediately on the UI thread, otherwise posts and returns at once; the original
    ' sender is discarded in favour of this object.
    DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseStateChangedEvent(e))
  End Sub

  Private Sub RaiseStateChangedEvent(e As YukonStateChangedEventArgs)
    ' With no subscribers RaiseEvent does nothing.
    RaiseEvent StateChanged(Me, e)
  End Sub

  Protected Overridable Sub Dispose(disposing As Boolean)
    ' Only disposing True, as from the public Dispose, detaches the handler; False merely sets the
    ' flag.
    If Not _disposedValue Then
      If (disposing) Then
        RemoveHandler _client.StateChanged, AddressOf OnStateChanged
      End If

      _disposedValue = True
    End If
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(disposing:=True)
  End Sub
End Class
