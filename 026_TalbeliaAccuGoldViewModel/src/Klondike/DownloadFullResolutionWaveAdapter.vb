' Connects a full-resolution wave downloader and its reporter to the MVVM Light default messenger
' in both directions. Incoming request and cancel messages go to the downloader, and the
' reporter's available, missing and progress events become outgoing messages. For an available
' wave, the event's data dictionary is split into its "Waves" sub-dictionary and the remaining
' metadata, and both are converted to raw results. A translator then fills an empty measurement,
' and that measurement's item collection is published. All subscriptions are made in the
' constructor and undone in Dispose.
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.Astatine.Klondike
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports GalaSoft.MvvmLight.Messaging


Namespace Klondike

    Public Class DownloadFullResolutionWaveAdapter
        Implements IDisposable

        Private Shared ReadOnly _log As Logger = New Logger(GetType(DownloadFullResolutionWaveAdapter).FullName)

        Private ReadOnly _fullResWaveDownloader As ICanDownloadFullResolutionWaves
        Private ReadOnly _fullResWaveReporter As IReportFullResolutionWaves

        Public Sub New(fullResWaveDownloader As ICanDownloadFullResolutionWaves,
                       fullResWaveReporter As IReportFullResolutionWaves)
            Me._fullResWaveDownloader = fullResWaveDownloader
            Me._fullResWaveReporter = fullResWaveReporter

            AddHandler _fullResWaveReporter.FullResolutionWaveAvailable, AddressOf OnFullResolutionWaveAvailable
            AddHandler _fullResWaveReporter.FullResolutionWaveMissing, AddressOf OnFullResolutionWaveMissing
            AddHandler _fullResWaveReporter.FullResolutionWaveDownloadProgressChanged, AddressOf OnFullResolutionWaveDownloadProgressChanged

            Messenger.Default.Register(Of RequestFullResolutionWaveDownloadMessage)(Me, AddressOf OnRequestDownloadFullResolutionWave)
            Messenger.Default.Register(Of RequestCancelFullResolutionWaveDownloadMessage)(Me, AddressOf OnRequestCancelFullResolutionWaveDownload)
        End Sub

        Private Sub OnFullResolutionWaveAvailable(sender As Object, e As FullResolutionWaveAvailableEventArgs)
            _log.Log(LogLevel.Enter, "Enter")

            Dim results = e.FullResWaveData
            Dim measurementItems = New MeasurementItemCollection()
            ' -1 is the id that gets published when the data has no "Waves" key, and it goes out
            ' with an empty item collection.
            Dim nuggetRawId = -1

            If results.ContainsKey("Waves") Then
                ' Must run before GetMetaResultItems, because it removes "Waves" from the
                ' dictionary and leaves the metadata conversion only the remaining entries.
                Dim waveRawResultItems = GetWaveResultItems(results)
                Dim metaResultItems = GetMetaResultItems(results)

                ' The metadata must hold a "DgId" entry whose Result converts with CInt; that
                ' number tells listeners which nugget the wave belongs to.
                nuggetRawId = CInt(metaResultItems("DgId").Result)

                ' With an empty wave set the message is still sent, carrying the id but no items.
                If waveRawResultItems.Count > 0 Then
                    Dim updatedMeasurementItems = ConvertToMeasurementItems(metaResultItems, waveRawResultItems)
                    measurementItems.AddRange(updatedMeasurementItems)
                End If
            End If

            Messenger.Default.Send(New FullResolutionWaveAvailableMessage(nuggetRawId, measurementItems))
        End Sub

        Private Shared Function GetWaveResultItems(results As KlondikeDataDictionary) As ReadOnlyRawResultDictionary
            Dim waveResultDictionary = TryCast(results("Waves"), KlondikeDataDictionary)
            Dim converter = New KlondikeDataToRawResultsConverter()
            Dim waveRawResultItems = converter.Convert(waveResultDictionary)
            ' Removing the key changes the dictionary taken from the event args itself, since no
            ' copy is made here.
            results.Remove("Waves")
            Return waveRawResultItems
        End Function

        Private Shared Function GetMetaResultItems(results As KlondikeDataDictionary) As ReadOnlyRawResultDictionary
            Dim converter = New KlondikeDataToRawResultsConverter()
            Return converter.Convert(results)
        End Function

        ''' <summary>
        ''' The parameters arrive as Object and are cast back with CType to IDictionary(Of String,
        ''' MeasurementRawResult), so an argument that doesn't implement it fails with
        ''' InvalidCastException. The measurement starts completely empty, the translator writes the
        ''' wave results into it, and only its item collection is returned.
        ''' </summary>
        Private Shared Function ConvertToMeasurementItems(metaResultItems As Object, waveRawResultItems As Object) As MeasurementItemCollection
            Dim measurement = SingleMeasurement.GetCompletelyEmpty()

            Dim resultTranslator = New MeasurementFullWaveResultTranslator(measurement)
            resultTranslator.UpdateWaveResults(CType(metaResultItems, IDictionary(Of String, MeasurementRawResult)), CType(waveRawResultItems, IDictionary(Of String, MeasurementRawResult)))

            Return measurement.MeasurementItemCollection
        End Function

        ''' <summary>
        ''' A missing wave is reported with the same message type as an available one, only with an
        ''' empty collection, so listeners handle both outcomes in one place.
        ''' </summary>
        Private Sub OnFullResolutionWaveMissing(sender As Object, e As FullResolutionWaveMissingEventArgs)
            Messenger.Default.Send(New FullResolutionWaveAvailableMessage(e.NuggetRawId, New MeasurementItemCollection()))
        End Sub

        Private Sub OnFullResolutionWaveDownloadProgressChanged(sender As Object, e As FullResolutionWaveDownloadProgressChangedEventArgs)
            Messenger.Default.Send(New FullResolutionWaveDownloadProgressChangedMessage(e.Progress))
        End Sub

        Private Sub OnRequestDownloadFullResolutionWave(msg As RequestFullResolutionWaveDownloadMessage)
            ' The message's Content is passed on unchanged as the download request.
            _fullResWaveDownloader.DownloadWave(msg.Content)
        End Sub

        Private Sub OnRequestCancelFullResolutionWaveDownload(msg As RequestCancelFullResolutionWaveDownloadMessage)
            _fullResWaveDownloader.CancelWaveDownload()
        End Sub

        Private _disposedValue As Boolean

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me._disposedValue Then
                If disposing Then
                    ' Unregistering both messenger handlers and removing all three reporter
                    ' handlers leaves neither the messenger nor the reporter referencing this
                    ' adapter.
                    Messenger.Default.Unregister(Of RequestFullResolutionWaveDownloadMessage)(Me, AddressOf OnRequestDownloadFullResolutionWave)
                    Messenger.Default.Unregister(Of RequestCancelFullResolutionWaveDownloadMessage)(Me, AddressOf OnRequestCancelFullResolutionWaveDownload)
                    RemoveHandler _fullResWaveReporter.FullResolutionWaveAvailable, AddressOf OnFullResolutionWaveAvailable
                    RemoveHandler _fullResWaveReporter.FullResolutionWaveMissing, AddressOf OnFullResolutionWaveMissing
                    RemoveHandler _fullResWaveReporter.FullResolutionWaveDownloadProgressChanged, AddressOf OnFullResolutionWaveDownloadProgressChanged
                End If
            End If

            Me._disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Namespace
