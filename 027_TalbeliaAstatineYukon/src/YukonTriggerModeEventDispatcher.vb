Imports GalaSoft.MvvmLight.Threading
Imports Talbelia.Yukon.YukonClient.Contracts

''' <summary>
''' Re-raises the client's trigger mode data on the UI thread with this object as sender.
''' DispatcherHelper must be initialized before the first event.
''' </summary>
Public Class YukonTriggerModeEventDispatcher
  Implements IReportTriggerModeData
  Implements IDisposable

  ''' <summary>
  ''' The wrapped source; ownership stays with the caller, since Dispose only removes the handler.
  ''' </summary>
  Private ReadOnly _client As IReportTriggerModeData
  Public Event TriggerModeDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportTriggerModeData.TriggerModeDataChanged
  Private _disposedValue As Boolean

  Public Sub New(client As IReportTriggerModeData)
    _client = client
    ' A Nothing client fails here, before any handler is attached.
    AddHandler _client.TriggerModeDataChanged, AddressOf OnTriggerModeDataChanged
  End Sub

  Private Sub OnTriggerModeDataChanged(sender As Object, e As YukonDataEventArgs)
    ' The lambda captures e, so the same args instance reaches subscribers, possibly later and on
    ' another thread than the one that raised it.
    DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseTriggerModeDataChangedEvent(e))
  End Sub

  Private Sub RaiseTriggerModeDataChangedEvent(e As YukonDataEventArgs)
    RaiseEvent TriggerModeDataChanged(Me, e)
  End Sub

  Protected Overridable Sub Dispose(disposing As Boolean)
    ' The flag makes Dispose idempotent; there is no finalizer, so disposing False is reached only
    ' through a subclass.
    If Not _disposedValue Then
      If (disposing) Then
        RemoveHandler _client.TriggerModeDataChanged, AddressOf OnTriggerModeDataChanged
      End If

      _disposedValue = True
    End If
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(disposing:=True)
  End Sub
End Class
