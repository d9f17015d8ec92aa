Option Strict On
Option Explicit On
Option Infer Off

Imports Talbelia.Klondike.KlondikeClient.Contracts

''' <summary>
''' Re-raises the client's settings change on the UI thread, with this proxy as sender instead of
''' the client.
''' </summary>
Public Class KlondikeSettingsDispatcherProxy
  Implements IReportKlondikeSettings
  Implements IDisposable

  Private ReadOnly _client As IReportKlondikeSettings
  Public Event SettingsChanged As EventHandler(Of KlondikeSettingsChangedEventArgs) Implements IReportKlondikeSettings.SettingsChanged

  ''' <summary>
  ''' client must not be Nothing. Its handler keeps this proxy reachable until Dispose is called.
  ''' </summary>
  Public Sub New(client As IReportKlondikeSettings)
    _client = client
    AddHandler _client.SettingsChanged, AddressOf OnClientSettingsChanged
  End Sub

  Private Sub OnClientSettingsChanged(sender As Object, e As KlondikeSettingsChangedEventArgs)
    ' On the UI thread this runs inline; otherwise it is queued. The same args object is
    ' delivered.
    GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseSettingsChangedEvent(e))
  End Sub

  Private Sub RaiseSettingsChangedEvent(e As KlondikeSettingsChangedEventArgs)
    RaiseEvent SettingsChanged(Me, e)
  End Sub

#Region "IDisposable Support"
  Private _disposedValue As Boolean ' To detect redundant calls

  ''' <summary>
  ''' After the first call, further calls do nothing.
  ''' </summary>
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not _disposedValue Then
      If disposing Then
        RemoveHandler _client.SettingsChanged, AddressOf OnClientSettingsChanged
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
