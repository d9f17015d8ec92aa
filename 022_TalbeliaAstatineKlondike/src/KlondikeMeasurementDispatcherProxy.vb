' Wraps a measurement-recording client and re-raises its three events on the UI thread, so
' subscribers can touch UI state without marshalling it themselves. The constructor hooks each
' client event to a private handler. That handler passes a matching raise method to MvvmLight's
' DispatcherHelper, which fires the proxy's event with this proxy as sender and the original event
' args unchanged. Dispose detaches the three handlers, so the client stops calling into the proxy.
Option Strict On
Option Explicit On
Option Infer Off

Imports Talbelia.Klondike.KlondikeClient.Contracts

Public Class KlondikeMeasurementDispatcherProxy
  Implements IRecordKlondikeMeasurements
  Implements IDisposable

  ''' <summary>
  ''' The wrapped client, kept so Dispose can remove the same handlers the constructor added.
  ''' </summary>
  Private ReadOnly _client As IRecordKlondikeMeasurements
  ''' <summary>
  ''' Subscribers see this proxy, not the client, as the sender of each event.
  ''' </summary>
  Public Event NewExposureStarted As EventHandler(Of KlondikeDataEventArgs) Implements IRecordKlondikeMeasurements.NewExposureStarted
  Public Event RealTimeValuesUpdated As EventHandler(Of KlondikeDataEventArgs) Implements IRecordKlondikeMeasurements.RealTimeValuesUpdated
  Public Event FinishedMeasurement As EventHandler(Of KlondikeDataEventArgs) Implements IRecordKlondikeMeasurements.FinishedMeasurement

  Public Sub New(client As IRecordKlondikeMeasurements)
    _client = client
    AddHandler _client.NewExposureStarted, AddressOf OnClientNewExposureStartedEvent
    AddHandler _client.RealTimeValuesUpdated, AddressOf OnClientRealTimeValuesUpdatedEvent
    AddHandler _client.FinishedMeasurement, AddressOf OnClientFinishedMeasurementEvent
  End Sub

  Private Sub OnClientNewExposureStartedEvent(sender As Object, e As KlondikeDataEventArgs)
    ' Off the UI thread, the lambda is queued with BeginInvoke and this handler returns before
    ' subscribers run; on the UI thread it runs synchronously. DispatcherHelper must have been
    ' initialized on the UI thread first.
    GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseNewExposureStartedEvent(e))
  End Sub

  Private Sub RaiseNewExposureStartedEvent(e As KlondikeDataEventArgs)
    RaiseEvent NewExposureStarted(Me, e)
  End Sub

  Private Sub OnClientRealTimeValuesUpdatedEvent(sender As Object, e As KlondikeDataEventArgs)
    GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseRealTimeValuesUpdatedEvent(e))
  End Sub

  Private Sub RaiseRealTimeValuesUpdatedEvent(e As KlondikeDataEventArgs)
    RaiseEvent RealTimeValuesUpdated(Me, e)
  End Sub

  Private Sub OnClientFinishedMeasurementEvent(sender As Object, e As KlondikeDataEventArgs)
    GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseFinishedMeasurementEvent(e))
  End Sub

  Private Sub RaiseFinishedMeasurementEvent(e As KlondikeDataEventArgs)
    RaiseEvent FinishedMeasurement(Me, e)
  End Sub

#Region "IDisposable Support"
  Private _disposedValue As Boolean ' To detect redundant calls

  ''' <summary>
  ''' Dispose only unhooks the client. A repeated call does nothing because the flag skips the
  ''' RemoveHandler calls.
  ''' </summary>
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not _disposedValue Then
      If disposing Then
        RemoveHandler _client.NewExposureStarted, AddressOf OnClientNewExposureStartedEvent
        RemoveHandler _client.RealTimeValuesUpdated, AddressOf OnClientRealTimeValuesUpdatedEvent
        RemoveHandler _client.FinishedMeasurement, AddressOf OnClientFinishedMeasurementEvent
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
