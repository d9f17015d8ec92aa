' Forwards the wrapped client's zero-stabilizing countdown duration event to the UI thread and
' re-raises it with this dispatcher as sender. The constructor subscribes, the handler marshals
' through DispatcherHelper.CheckBeginInvokeOnUI, and Dispose unsubscribes once.
Imports GalaSoft.MvvmLight.Threading
Imports Talbelia.Yukon.YukonClient.Contracts

Public Class YukonZeroStabilizingCountdownDurationDataEventDispatcher
  Implements IReportZeroStabilizingCountdownDurationData
  Implements IDisposable

  Private ReadOnly _client As IReportZeroStabilizingCountdownDurationData
  Public Event ZeroStabilizingCountdownDurationDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportZeroStabilizingCountdownDurationData.ZeroStabilizingCountdownDurationDataChanged
  Private _disposedValue As Boolean

  Public Sub New(client As IReportZeroStabilizingCountdownDurationData)
    _client = client
    AddHandler _client.ZeroStabilizingCountdownDurationDataChanged, AddressOf OnZeroStabilizingCountdownDurationDataChanged
  End Sub

  Private Sub OnZeroStabilizingCountdownDurationDataChanged(sender As Object, e As YukonDataEventArgs)
    ' The raise runs inline on the UI thread or is queued there from other threads.
    DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseZeroStabilizingCountdownDurationDataChangedEvent(e))
  End Sub

  Private Sub RaiseZeroStabilizingCountdownDurationDataChangedEvent(e As YukonDataEventArgs)
    RaiseEvent ZeroStabilizingCountdownDurationDataChanged(Me, e)
  End Sub

  ''' <summary>
  ''' Removes the client subscription on the first disposing call. The flag is set only inside the
  ''' guard, so repeated calls are ignored.
  ''' </summary>
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not _disposedValue Then
      If (disposing) Then
        RemoveHandler _client.ZeroStabilizingCountdownDurationDataChanged, AddressOf OnZeroStabilizingCountdownDurationDataChanged
      End If

      _disposedValue = True
    End If
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in 'Dispose(disposing As Boolean)' method
    Dispose(disposing:=True)
    ' Tells the runtime not to finalize this instance, since cleanup has already run.
    GC.SuppressFinalize(Me)
  End Sub
End Class
