Imports GalaSoft.MvvmLight.Threading
Imports Talbelia.Yukon.YukonClient.Contracts

''' <summary>
''' Re-raises the client's settings changes on the UI thread with this object as sender.
''' DispatcherHelper must be initialized before the first event.
''' </summary>
Public Class YukonSettingsEventDispatcher
  Implements IReportYukonSettings
  Implements IDisposable

  ''' <summary>
  ''' Held only to subscribe and unsubscribe; this class never disposes it.
  ''' </summary>
  Private ReadOnly _client As IReportYukonSettings
  Public Event SettingsChanged As EventHandler(Of YukonSettingsChangedEventArgs) Implements IReportYukonSettings.SettingsChanged
  Private _disposedValue As Boolean

  Public Sub New(client As IReportYukonSettings)
    _client = client
    AddHandler _client.SettingsChanged, AddressOf OnSettingsChanged
  End Sub

  ''' <summary>
  ''' Runs on whatever thread the client raises from. The raise is queued when that is not the UI
  ''' thread, so the client does not wait for subscribers and their exceptions surface on the UI
  ''' thread.
  ''' </summary>
  Private Sub OnSettingsChanged(sender As Object, e As YukonSettingsChangedEventArgs)
    DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseSettingsChangedEvent(e))
  End Sub

  Private Sub RaiseSettingsChangedEvent(e As YukonSettingsChangedEventArgs)
    RaiseEvent SettingsChanged(Me, e)
  End Sub

  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not _disposedValue Then
      If (disposing) Then
        ' Must name the same handler as the constructor so the removal matches; events already
        ' queued before this still reach subscribers.
        RemoveHandler _client.SettingsChanged, AddressOf OnSettingsChanged
      End If

      _disposedValue = True
    End If
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(disposing:=True)
  End Sub
End Class
