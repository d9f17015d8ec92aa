Imports GalaSoft.MvvmLight.Threading
Imports Talbelia.Yukon.YukonClient.Contracts

''' <summary>
''' Re-raises the recorder's three measurement events on the UI thread with this object as sender;
''' starting and stopping a recording go straight to the recorder.
''' DispatcherHelper must be initialized before the first event.
''' </summary>
Public Class YukonMeasurementEventDispatcher
  Implements IRecordMeasurements
  Implements IDisposable

  ''' <summary>
  ''' The wrapped recorder. Dispose only detaches from its events; it neither stops the recording
  ''' nor disposes the recorder.
  ''' </summary>
  Private ReadOnly _client As IRecordMeasurements
  Public Event NewExposureStarted As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.NewExposureStarted
  Public Event RealTimeValuesUpdated As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.RealTimeValuesUpdated
  Public Event FinishedMeasurement As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.FinishedMeasurement
  Private _disposedValue As Boolean

  ''' <summary>
  ''' Until Dispose runs, the recorder's delegates keep this object reachable for as long as the
  ''' recorder lives.
  ''' </summary>
  Public Sub New(client As IRecordMeasurements)
    _client = client
    AddHandler _client.NewExposureStarted, AddressOf OnNewExposureStarted
    AddHandler _client.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdated
    AddHandler _client.FinishedMeasurement, AddressOf OnFinishedMeasurement
  End Sub

  ''' <summary>
  ''' Called on the caller's own thread; unlike the events, nothing here is marshalled to the UI
  ''' thread.
  ''' </summary>
  Public Sub StartRecording() Implements IRecordMeasurements.StartRecording
    _client.StartRecording()
  End Sub

  Public Sub StopRecording() Implements IRecordMeasurements.StopRecording
    _client.StopRecording()
  End Sub

  ''' <summary>
  ''' CheckBeginInvokeOnUI runs the raise at once when already on the UI thread and otherwise queues
  ''' it without waiting, so a recorder thread never blocks on UI subscribers. The recorder's sender
  ''' is dropped; the same args object is passed on.
  ''' </summary>
  Private Sub OnNewExposureStarted(sender As Object, e As YukonDataEventArgs)
    DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseNewExposureStartedEvent(e))
  End Sub

  Private Sub OnRealTimeValuesUpdated(sender As Object, e As YukonDataEventArgs)
    DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseRealTimeValuesUpdatedEvent(e))
  End Sub

  Private Sub OnFinishedMeasurement(sender As Object, e As YukonDataEventArgs)
    DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseFinishedMeasurementEvent(e))
  End Sub

  Private Sub RaiseNewExposureStartedEvent(e As YukonDataEventArgs)
    RaiseEvent NewExposureStarted(Me, e)
  End Sub

  Private Sub RaiseRealTimeValuesUpdatedEvent(e As YukonDataEventArgs)
    RaiseEvent RealTimeValuesUpdated(Me, e)
  End Sub

  Private Sub RaiseFinishedMeasurementEvent(e As YukonDataEventArgs)
    RaiseEvent FinishedMeasurement(Me, e)
  End Sub

  Protected Overridable Sub Dispose(disposing As Boolean)
    ' A second Dispose finds the flag set and does nothing.
    If Not _disposedValue Then
      If (disposing) Then
        ' AddressOf builds a delegate equal to the one added in the constructor, so this removal
        ' matches it. Raises already queued on the UI thread still run after this.
        RemoveHandler _client.NewExposureStarted, AddressOf OnNewExposureStarted
        RemoveHandler _client.RealTimeValuesUpdated, AddressOf OnRealTimeValuesUpdated
        RemoveHandler _client.FinishedMeasurement, AddressOf OnFinishedMeasurement
      End If

      _disposedValue = True
    End If
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(disposing:=True)
  End Sub
End Class
