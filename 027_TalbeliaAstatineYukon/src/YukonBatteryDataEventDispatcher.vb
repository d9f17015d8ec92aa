Imports GalaSoft.MvvmLight.Threading
Imports Talbelia.Yukon.YukonClient.Contracts

''' <summary>
''' This class is a bridge between the YukonClient and upper layers
''' in the application, when the client wants to raise a Yukon event
''' it first checks if it has been triggered by the underlying library
''' thread or by a UI thread.
''' If triggered by the library thread it will call Invoke on that thread
''' if triggered by the UI thread it will direstly raise the event.
''' </summary>
Public Class YukonBatteryDataEventDispatcher
  Implements IReportBatteryData
  Implements IDisposable
  Private ReadOnly _client As IReportBatteryData

  Public Event BatteryDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportBatteryData.BatteryDataChanged

#Region "Dispose support and unset event handlers"
  Private _disposedValue As Boolean

#End Region

  Public Sub New(client As IReportBatteryData)
    _client = client
    AddHandler _client.BatteryDataChanged, AddressOf OnClientBatteryDataChanged
  End Sub

  ''' <summary>
  ''' Same dispatch as the reanalysis dispatcher: immediate on the UI thread and queued otherwise,
  ''' so a queued call can still raise the event after Dispose.
  ''' </summary>
  Private Sub OnClientBatteryDataChanged(sender As Object, e As YukonDataEventArgs)
    'Invokes on UI thread the event to avoid cross thread calls
    DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseBatteryDataChangedEvent(e))
  End Sub

  ''' <summary>
  ''' Handlers receive this dispatcher as the sender, not the client.
  ''' </summary>
  Private Sub RaiseBatteryDataChangedEvent(e As YukonDataEventArgs)
        RaiseEvent BatteryDataChanged(Me, e)
    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Only the first call has any effect, and it removes the handler only when disposing is True.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then
            If disposing Then
                RemoveHandler _client.BatteryDataChanged, AddressOf OnClientBatteryDataChanged
            End If
        End If
        _disposedValue = True
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region
End Class
