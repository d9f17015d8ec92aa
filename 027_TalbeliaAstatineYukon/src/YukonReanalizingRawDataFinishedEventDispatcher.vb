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
Public Class YukonReanalizingRawDataFinishedEventDispatcher
  Implements ICanReanalizeRawData, IDisposable

  ''' <summary>
  ''' Held so Dispose can remove the handler. Until then the client's event keeps this dispatcher
  ''' alive.
  ''' </summary>
  Private ReadOnly _client As ICanReanalizeRawData
  Public Event ReanalizingRawDataFinished As EventHandler(Of YukonDataEventArgs) Implements ICanReanalizeRawData.ReanalizingRawDataFinished


#Region "Dispose support and unset event handlers"
  Private _disposedValue As Boolean ' To detect redundant calls

#End Region

  Public Sub New(client As ICanReanalizeRawData)
    _client = client
    AddHandler _client.ReanalizingRawDataFinished, AddressOf OnClientReanalizingRawDataFinishedEvent
  End Sub

  ''' <summary>
  ''' Runs at once when already on the UI thread, otherwise queues and returns, so the event can
  ''' fire after this returns or even after Dispose. DispatcherHelper.Initialize must have run on
  ''' the UI thread first. Handlers see this dispatcher as the sender.
  ''' </summary>
  Private Sub OnClientReanalizingRawDataFinishedEvent(sender As Object, e As YukonDataEventArgs)
    'Invokes on UI thread the event to avoid cross thread calls
    DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseEvent ReanalizingRawDataFinished(Me, e))
  End Sub

  Public Sub ReanalizeRawData(settings As YukonDataDictionary) Implements ICanReanalizeRawData.ReanalizeRawData
        _client.ReanalizeRawData(settings)
    End Sub

#Region "IDisposable Support"
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then
            If disposing Then
                RemoveHandler _client.ReanalizingRawDataFinished, AddressOf OnClientReanalizingRawDataFinishedEvent
            End If
            _disposedValue = True
        End If
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
