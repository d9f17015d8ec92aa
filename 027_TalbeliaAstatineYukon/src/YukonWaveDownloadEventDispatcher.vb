' Re-raises the three full-resolution wave events of a wrapped client on the UI thread, so UI
' subscribers can handle them directly. The constructor subscribes to all three client events.
' Each handler passes its event args to DispatcherHelper.CheckBeginInvokeOnUI, which runs the
' matching Raise method, and that method raises the same event with this dispatcher as sender.
' DispatcherHelper must already be initialized on the UI thread. Dispose detaches the handlers
' from the client.
Imports GalaSoft.MvvmLight.Threading
Imports Talbelia.Yukon.YukonClient.Contracts

Public Class YukonWaveDownloadEventDispatcher
  Implements IReportFullResolutionWaves
  Implements IDisposable

  ''' <summary>
  ''' The event source being wrapped; its events are forwarded until Dispose removes the
  ''' subscriptions.
  ''' </summary>
  Private ReadOnly _client As IReportFullResolutionWaves
  Public Event FullResolutionWaveAvailable As EventHandler(Of FullResolutionWaveAvailableEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveAvailable
  Public Event FullResolutionWaveMissing As EventHandler(Of FullResolutionWaveMissingEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveMissing
  Public Event FullResolutionWaveDownloadProgressChanged As EventHandler(Of FullResolutionWaveDownloadProgressChangedEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveDownloadProgressChanged
  Private _disposedValue As Boolean

  ''' <summary>
  ''' Because of these subscriptions, the client keeps a reference to this dispatcher until Dispose
  ''' removes the handlers.
  ''' </summary>
  Public Sub New(client As IReportFullResolutionWaves)
    _client = client
    AddHandler _client.FullResolutionWaveAvailable, AddressOf OnFullResolutionWaveAvailable
    AddHandler _client.FullResolutionWaveMissing, AddressOf OnFullResolutionWaveMissing
    AddHandler _client.FullResolutionWaveDownloadProgressChanged, AddressOf OnFullResolutionWaveDownloadProgressChangedEvent
  End Sub

  Private Sub OnFullResolutionWaveAvailable(sender As Object, e As FullResolutionWaveAvailableEventArgs)
    ' The raise runs inline when already on the UI thread; otherwise it is queued and may fire
    ' after this handler returns. The args object is passed through unchanged.
    DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseFullResolutionWaveAvailableEvent(e))
  End Sub

  Private Sub OnFullResolutionWaveMissing(sender As Object, e As FullResolutionWaveMissingEventArgs)
    DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseFullResolutionWaveMissingEvent(e))
  End Sub

  Private Sub OnFullResolutionWaveDownloadProgressChangedEvent(sender As Object, e As FullResolutionWaveDownloadProgressChangedEventArgs)
    DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseFullResolutionWaveDownloadProgressChangedEvent(e))
  End Sub

  Private Sub RaiseFullResolutionWaveAvailableEvent(e As FullResolutionWaveAvailableEventArgs)
    RaiseEvent FullResolutionWaveAvailable(Me, e)
  End Sub

  Private Sub RaiseFullResolutionWaveMissingEvent(e As FullResolutionWaveMissingEventArgs)
    RaiseEvent FullResolutionWaveMissing(Me, e)
  End Sub

  Private Sub RaiseFullResolutionWaveDownloadProgressChangedEvent(e As FullResolutionWaveDownloadProgressChangedEventArgs)
    RaiseEvent FullResolutionWaveDownloadProgressChanged(Me, e)
  End Sub

  ''' <summary>
  ''' Unsubscribes from the client only on the first call and only when disposing is True. The flag
  ''' is set either way, so later calls do nothing.
  ''' </summary>
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not _disposedValue Then
      If (disposing) Then
        RemoveHandler _client.FullResolutionWaveAvailable, AddressOf OnFullResolutionWaveAvailable
        RemoveHandler _client.FullResolutionWaveMissing, AddressOf OnFullResolutionWaveMissing
        RemoveHandler _client.FullResolutionWaveDownloadProgressChanged, AddressOf OnFullResolutionWaveDownloadProgressChangedEvent
      End If
    End If
    _disposedValue = True
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in 'Dispose(disposing As Boolean)' method
    Dispose(disposing:=True)
  End Sub
End Class
