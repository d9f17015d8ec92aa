' Connects a full-resolution wave downloader and its reporter to the application-wide MVVM Light
' messenger. Download and cancel request messages are passed to the downloader. The reporter's
' three events become outgoing messages. For wave data, the dictionary is split into wave entries
' and metadata, converted into a measurement item collection, and broadcast with its DgId. A
' missing wave is broadcast as the same available-message type with an empty collection, so
' listeners handle both outcomes in one place. Subscriptions made in the constructor stay active
' until Dispose removes them.
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace YukonAdapters
    Public Class DownloadFullResolutionWaveAdapter
        Implements IDisposable

        ''' <summary>
        ''' Shared logger named after the class. Only the available-wave handler writes to it.
        ''' </summary>
        Private Shared ReadOnly _log As New Logger(GetType(DownloadFullResolutionWaveAdapter).FullName)
        Private ReadOnly _fullResWaveDownloader As ICanDownloadFullResolutionWaves
        Private ReadOnly _fullResWaveReporter As IReportFullResolutionWaves
        Private _disposedValue As Boolean

#Region "Public Interface"

        Public Sub New(fullResWaveDownloader As ICanDownloadFullResolutionWaves, fullResWaveReporter As IReportFullResolutionWaves)
            _fullResWaveDownloader = fullResWaveDownloader
            _fullResWaveReporter = fullResWaveReporter

            ' Through these handlers the reporter keeps a reference to this instance, so Dispose
            ' must remove them for the adapter to stop receiving events.
            AddHandler _fullResWaveReporter.FullResolutionWaveAvailable, AddressOf OnFullResolutionWaveAvailable
            AddHandler _fullResWaveReporter.FullResolutionWaveMissing, AddressOf OnFullResolutionWaveMissing
            AddHandler _fullResWaveReporter.FullResolutionWaveDownloadProgressChanged, AddressOf OnFullResolutionWaveDownloadProgressChanged

            ' Registration is on the process-wide default messenger, so any sender of these
            ' request messages drives this adapter.
            Messenger.Default.Register(Of RequestFullResolutionWaveDownloadMessage)(Me, AddressOf OnRequestDownloadFullResolutionWave)
            Messenger.Default.Register(Of RequestCancelFullResolutionWaveDownloadMessage)(Me, AddressOf OnRequestCancelFullResolutionWaveDownload)
        End Sub

#End Region

#Region "Event Handlers"

        Private Sub OnFullResolutionWaveAvailable(sender As Object, e As FullResolutionWaveAvailableEventArgs)
            _log.Log(LogLevel.Notice, "Enter")
            Dim wavesData As YukonDataDictionary = e.FullResWaveData
            Dim measItemsRead As New MeasurementItemCollection()

            ' -1 is the DgId sent when the data has no "Waves" entry, and an empty collection goes
            ' with it.
            Dim dgId As Integer = -1 ' Invalid DgId 
            If wavesData.ContainsKey("Waves") Then
                ' This must run before GetMetaResultItems because it removes the "Waves" entry
                ' from the dictionary. The metadata conversion then sees only the remaining
                ' top-level entries. Swapping the two calls would fold the wave data into the
                ' metadata as well.
                Dim waveResultItems As ReadOnlyRawResultDictionary = GetWaveResultItems(wavesData)
                Dim metaResultItems As ReadOnlyRawResultDictionary = GetMetaResultItems(wavesData)
                ' Assumes the metadata has a "DgId" entry whose Result converts to an Integer
                ' through CInt.
                dgId = CInt(metaResultItems("DgId").Result)
                ' If "Waves" is present but converts to no entries, the real DgId is still sent,
                ' paired with an empty collection.
                If waveResultItems.Count > 0 Then
                    Dim measurementItems As MeasurementItemCollection = ConvertToMeasurementItems(metaResultItems, waveResultItems)
                    measItemsRead.AddRange(measurementItems)
                End If
            End If

            ' Sent on every path, so each available event produces exactly one message.
            Messenger.Default.Send(New FullResolutionWaveAvailableMessage(dgId, measItemsRead))
        End Sub

        ''' <summary>
        ''' Converts the nested "Waves" dictionary to raw results, then removes that key from the
        ''' caller's dictionary. The caller relies on this removal.
        ''' </summary>
        Private Shared Function GetWaveResultItems(results As YukonDataDictionary) As ReadOnlyRawResultDictionary
            Dim full_res_waves As YukonDataDictionary = TryCast(results("Waves"), YukonDataDictionary)
            Dim wavesRawResultItems As ReadOnlyRawResultDictionary = (New YukonDataToRawResultsConverter).Convert(full_res_waves)
            results.Remove("Waves")
            Return wavesRawResultItems
        End Function


        Private Shared Function GetMetaResultItems(results As YukonDataDictionary) As ReadOnlyRawResultDictionary
            Return (New YukonDataToRawResultsConverter).Convert(results)
        End Function

        ''' <summary>
        ''' Starts from a completely empty SingleMeasurement and lets the full-wave translator write
        ''' the metadata and wave results into it. It then returns that measurement's item
        ''' collection. Both parameters are typed Object and are passed straight to
        ''' UpdateWaveResults.
        ''' </summary>
        Private Shared Function ConvertToMeasurementItems(metaResultItems As Object, waveRawResultItems As Object) As MeasurementItemCollection

            Dim totalMeas As SingleMeasurement = SingleMeasurement.GetCompletelyEmpty()
            Dim measWaveTranslator As MeasurementWaveResultTranslatorBase = New MeasurementFullWaveResultTranslator(totalMeas)
            measWaveTranslator.UpdateWaveResults(metaResultItems, waveRawResultItems)

            Return totalMeas.MeasurementItemCollection
        End Function

        Private Sub OnFullResolutionWaveMissing(sender As Object, e As FullResolutionWaveMissingEventArgs)
            ' The reporter's NuggetRawId takes the place of the DgId, with an empty collection
            ' marking that no wave data arrived.
            Messenger.Default.Send(New FullResolutionWaveAvailableMessage(e.NuggetRawId, New MeasurementItemCollection))
        End Sub

        Private Sub OnFullResolutionWaveDownloadProgressChanged(sender As Object, e As FullResolutionWaveDownloadProgressChangedEventArgs)
            Messenger.Default.Send(New FullResolutionWaveDownloadProgressChangedMessage(e.Progress))
        End Sub

        Private Sub OnRequestDownloadFullResolutionWave(msg As RequestFullResolutionWaveDownloadMessage)
            ' msg.Content is passed unchanged, so the sender decides which wave is downloaded.
            _fullResWaveDownloader.DownloadWave(msg.Content)
        End Sub

        Private Sub OnRequestCancelFullResolutionWaveDownload(msg As RequestCancelFullResolutionWaveDownloadMessage)
            _fullResWaveDownloader.CancelWaveDownload()
        End Sub

#End Region

#Region "IDispose"

        ''' <summary>
        ''' Unregisters the messages and removes the event handlers only on the first call with
        ''' disposing True. The flag is set either way, so any later call does nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not _disposedValue Then
                If disposing Then
                    Messenger.Default.Unregister(Of RequestFullResolutionWaveDownloadMessage)(Me, AddressOf OnRequestDownloadFullResolutionWave)
                    Messenger.Default.Unregister(Of RequestCancelFullResolutionWaveDownloadMessage)(Me, AddressOf OnRequestCancelFullResolutionWaveDownload)

                    RemoveHandler _fullResWaveReporter.FullResolutionWaveAvailable, AddressOf OnFullResolutionWaveAvailable
                    RemoveHandler _fullResWaveReporter.FullResolutionWaveMissing, AddressOf OnFullResolutionWaveMissing
                    RemoveHandler _fullResWaveReporter.FullResolutionWaveDownloadProgressChanged, AddressOf OnFullResolutionWaveDownloadProgressChanged
                End If
            End If

            _disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
