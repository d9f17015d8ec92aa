' Re-raises the wrapped client's trigger-mode change notifications on the UI dispatcher thread, so
' subscribers of this proxy can work with UI-bound state directly. The constructor subscribes to
' the client, each client event is passed through DispatcherHelper, and Dispose detaches the
' handler so the client no longer holds a reference to this proxy.
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Obdedex.LogWrapper
Imports GalaSoft.MvvmLight.Threading

Public Class KlondikeTriggerModeDispatcherProxy
    Implements IReportTriggerModeData, IDisposable
    Private ReadOnly _client As IReportTriggerModeData
    Public Event TriggerModeDataChanged As EventHandler(Of KlondikeDataEventArgs) Implements IReportTriggerModeData.TriggerModeDataChanged

    Public Sub New(client As IReportTriggerModeData)
        _client = client
        AddHandler _client.TriggerModeDataChanged, AddressOf OnClientTriggerModeDataChanged
    End Sub


    Private Sub OnClientTriggerModeDataChanged(sender As Object, e As KlondikeDataEventArgs)
        ' CheckBeginInvokeOnUI runs the lambda at once when already on the UI thread and otherwise
        ' queues it without waiting, so the client's thread is never blocked.
        DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseTriggerModeDataChangedEvent(e))
    End Sub

    Private Sub RaiseTriggerModeDataChangedEvent(e As KlondikeDataEventArgs)
        RaiseEvent TriggerModeDataChanged(Me, e)
    End Sub

#Region "IDisposable Support"
    Private _disposedValue As Boolean ' So ermitteln Sie überflüssige Aufrufe.

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _disposedValue Then
            If disposing AndAlso _client IsNot Nothing Then
                RemoveHandler _client.TriggerModeDataChanged, AddressOf OnClientTriggerModeDataChanged
            End If


        End If
        _disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
    End Sub

#End Region

End Class
