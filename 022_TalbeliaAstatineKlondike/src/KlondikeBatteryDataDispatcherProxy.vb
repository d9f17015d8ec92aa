' Wraps a battery data reporter and raises its BatteryDataChanged event again through MvvmLight's
' DispatcherHelper, so subscribers receive it on the UI thread. The constructor attaches to the
' wrapped client, and Dispose detaches once.
Imports System.Runtime.InteropServices
Imports GalaSoft.MvvmLight.Threading
Imports Talbelia.Klondike.KlondikeClient.Contracts

Public Class KlondikeBatteryDataDispatcherProxy
    Implements IReportBatteryData, IDisposable

    Private ReadOnly _client As IReportBatteryData
    Public Event BatteryDataChanged As EventHandler(Of KlondikeDataEventArgs) Implements IReportBatteryData.BatteryDataChanged

    Public Sub New(client As IReportBatteryData)
        _client = client
        AddHandler _client.BatteryDataChanged, AddressOf OnClientBatteryDataChanged
    End Sub

    Private Sub OnClientBatteryDataChanged(sender As Object, e As KlondikeDataEventArgs)
        ' When already on the UI thread, CheckBeginInvokeOnUI runs the raise immediately;
        ' otherwise it queues it asynchronously, so handlers may run after this method returns.
        DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseBatteryDataChangedEvent(e))
    End Sub

    Private Sub RaiseBatteryDataChangedEvent(e As KlondikeDataEventArgs)
        RaiseEvent BatteryDataChanged(Me, e)
    End Sub

#Region "IDisposable Support"
    Private _disposedValue As Boolean ' Dient zur Erkennung redundanter Aufrufe.

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then
            If disposing Then
                ' Dispose(False) skips this step, so only an explicit Dispose call removes the
                ' client's delegate reference to this proxy.
                RemoveHandler _client.BatteryDataChanged, AddressOf OnClientBatteryDataChanged
            End If
            _disposedValue = True
        End If
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie den Bereinigungscode in Dispose(disposing As Boolean) ein.
        Dispose(True)
    End Sub

#End Region
End Class
