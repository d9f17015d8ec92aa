' Passes the client's three full-resolution wave notifications (wave available, wave missing and
' download progress) onto the UI dispatcher thread and re-raises them from this proxy with the
' same event args. Each client event goes to a private On handler, which hands a Raise call to
' DispatcherHelper, and the Raise method then fires the matching public event with this proxy as
' sender. Construction subscribes all three handlers and Dispose removes them again; until then
' the client's event lists keep this proxy alive.
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Obdedex.LogWrapper
Imports GalaSoft.MvvmLight.Threading

Public Class KlondikeWaveDownloadDispatcherProxy
    Implements IReportFullResolutionWaves, IDisposable
    Private ReadOnly _client As IReportFullResolutionWaves
    Public Event FullResolutionWaveAvailable As EventHandler(Of FullResolutionWaveAvailableEventArgs) _
        Implements IReportFullResolutionWaves.FullResolutionWaveAvailable

    Public Event FullResolutionWaveMissing As EventHandler(Of FullResolutionWaveMissingEventArgs) _
        Implements IReportFullResolutionWaves.FullResolutionWaveMissing

    Public Event FullResolutionWaveDownloadProgressChanged As _
        EventHandler(Of FullResolutionWaveDownloadProgressChangedEventArgs) _
        Implements IReportFullResolutionWaves.FullResolutionWaveDownloadProgressChanged

    Public Sub New(client As IReportFullResolutionWaves)
        _client = client
        AddHandler _client.FullResolutionWaveAvailable, AddressOf OnFullResolutionWaveAvailable
        AddHandler _client.FullResolutionWaveMissing, AddressOf OnFullResolutionWaveMissing
        AddHandler _client.FullResolutionWaveDownloadProgressChanged,
            AddressOf OnFullResolutionWaveDownloadProgressChangedEvent
    End Sub

    Private Sub OnFullResolutionWaveAvailable(sender As Object, e As FullResolutionWaveAvailableEventArgs)
        ' Off the UI thread the raise is only queued, so subscribers run after this handler has
        ' already returned to the client.
        DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseFullResolutionWaveAvailableEvent(e))
    End Sub

    Private Sub OnFullResolutionWaveMissing(sender As Object, e As FullResolutionWaveMissingEventArgs)
        DispatcherHelper.CheckBeginInvokeOnUI(Sub() RaiseFullResolutionWaveMissingEvent(e))
    End Sub

    Private Sub OnFullResolutionWaveDownloadProgressChangedEvent(
        sender As Object, e As FullResolutionWaveDownloadProgressChangedEventArgs)

        DispatcherHelper.CheckBeginInvokeOnUI(
            Sub() RaiseFullResolutionWaveDownloadProgressChangedEvent(e)
        )
    End Sub

    Private Sub RaiseFullResolutionWaveAvailableEvent(e As FullResolutionWaveAvailableEventArgs)
        RaiseEvent FullResolutionWaveAvailable(Me, e)
    End Sub

    Private Sub RaiseFullResolutionWaveMissingEvent(e As FullResolutionWaveMissingEventArgs)
        RaiseEvent FullResolutionWaveMissing(Me, e)
    End Sub

    Private Sub RaiseFullResolutionWaveDownloadProgressChangedEvent(e As FullResolutionWaveDownloadProgressChangedEventArgs)
        RaiseEvent FullResolutionWaveDownloadProgressChanged(Me, e)
    End Sub

#Region "IDisposable Support"
    Private _disposedValue As Boolean ' So ermitteln Sie überflüssige Aufrufe.

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not _disposedValue Then
            If disposing Then
                ' Each RemoveHandler must name the same method as its AddHandler in the
                ' constructor, otherwise the client keeps that delegate and still calls into this
                ' proxy.
                RemoveHandler _client.FullResolutionWaveAvailable, AddressOf OnFullResolutionWaveAvailable
                RemoveHandler _client.FullResolutionWaveMissing, AddressOf OnFullResolutionWaveMissing
                RemoveHandler _client.FullResolutionWaveDownloadProgressChanged,
                    AddressOf OnFullResolutionWaveDownloadProgressChangedEvent
            End If

        End If
        ' Set outside the disposing check, so a second Dispose call skips the unsubscribe
        ' entirely.
        _disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
    End Sub

#End Region

End Class
