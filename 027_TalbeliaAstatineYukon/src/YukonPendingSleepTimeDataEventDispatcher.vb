Imports GalaSoft.MvvmLight.Threading
Imports Talbelia.Yukon.YukonClient.Contracts

''' <summary>
''' Re-raises the client's pending sleep time data on the UI thread with this object as sender.
''' DispatcherHelper must be initialized before the first event.
''' </summary>
Public Class YukonPendingSleepTimeDataEventDispatcher
  Implements IReportPendingSleepTimeData
  Implements IDisposable

  ''' <summary>
  ''' The wrapped source; Dispose detaches from its event but does not dispose it.
  ''' </summary>
  Private ReadOnly _client As IReportPendingSleepTimeData
  Public Event PendingSleepTimeDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportPendingSleepTimeData.PendingSleepTimeDataChanged
  Private _disposedValue As Boolean

  Public Sub New(client As IReportPendingSleepTimeData)
    _client = client
    ' The source's delegate keeps this object reachable until Dispose removes it.
    AddHandler _client.PendingSleepTimeDataChanged, AddressOf OnPendingSleepTimeDataChanged
  End Sub

  Private Sub OnPendingSleepTimeDataChanged(sender As Object, e As YukonDataEventArgs)
    ' On the UI thread the raise happens immediately; from any other thread it is queued and this
    ' handler returns without waiting. The source's sender is replaced by this object.
    DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaisePendingSleepTimeDataChangedEvent(e))
  End Sub

  Private Sub RaisePendingSleepTimeDataChangedEvent(e As YukonDataEventArgs)
    RaiseEvent PendingSleepTimeDataChanged(Me, e)
  End Sub

  Protected Overridable Sub Dispose(disposing As Boolean)
    ' Repeated Dispose calls are no-ops once the flag is set; a raise already queued still fires
    ' afterwards.
    If Not _disposedValue Then
      If (disposing) Then
        RemoveHandler _client.PendingSleepTimeDataChanged, AddressOf OnPendingSleepTimeDataChanged
      End If

      _disposedValue = True
    End If
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(disposing:=True)
  End Sub
End Class
