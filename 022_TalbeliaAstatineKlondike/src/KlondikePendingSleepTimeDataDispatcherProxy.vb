' Wraps a pending-sleep-time reporting client and re-raises its single change event on the UI
' thread, with this proxy as sender. The constructor hooks the client's event, the handler hands a
' raise call to MvvmLight's DispatcherHelper, and Dispose unhooks it.
Option Strict On
Option Explicit On
Option Infer Off

Imports Talbelia.Klondike.KlondikeClient.Contracts

Public Class KlondikePendingSleepTimeDataDispatcherProxy
  Implements IReportPendingSleepTimeData
  Implements IDisposable

  Private ReadOnly _client As IReportPendingSleepTimeData
  Public Event PendingSleepTimeDataChanged As EventHandler(Of KlondikeDataEventArgs) Implements IReportPendingSleepTimeData.PendingSleepTimeDataChanged

  Public Sub New(client As IReportPendingSleepTimeData)
    _client = client
    AddHandler _client.PendingSleepTimeDataChanged, AddressOf OnClientPendingSleepTimeChanged
  End Sub

  Private Sub OnClientPendingSleepTimeChanged(sender As Object, e As KlondikeDataEventArgs)
    ' Delivery may be deferred to the UI dispatcher, so subscribers can receive the event after
    ' the client's own raise has already returned.
    GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaisePendingSleepTimeChangedEvent(e))
  End Sub

  Private Sub RaisePendingSleepTimeChangedEvent(e As KlondikeDataEventArgs)
    RaiseEvent PendingSleepTimeDataChanged(Me, e)
  End Sub

#Region "IDisposable Support"
  Private _disposedValue As Boolean ' To detect redundant calls

  ''' <summary>
  ''' A second call finds the flag set and does nothing.
  ''' </summary>
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not _disposedValue Then
      If disposing Then
        RemoveHandler _client.PendingSleepTimeDataChanged, AddressOf OnClientPendingSleepTimeChanged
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
