Imports System.IO.Hashing
Imports System.Text
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The Yukon client's chunked download, file transfer and error paths through the program's own
''' chain (CommandsFactory, keep-alive TCP transporter, YukonSequenceFactory, YukonClient and its
''' decorators) against the stand-in device on loopback; the plain jobs run through 026's
''' YukonDeviceModelTests.
''' </summary>
Public Class YukonClientTests

    Private Shared Function Waves(data As YukonDataDictionary) As YukonDataDictionary
        ' The cast throws InvalidCastException if "Waves" holds anything other than a
        ' YukonDataDictionary.
        Return DirectCast(data("Waves"), YukonDataDictionary)
    End Function

    <Fact>
    Public Sub FullResolutionWaveIsDownloadedInChunksAndAMissingWaveIsReported()
        Using device As New LoopbackDevice
            device.Connect()
            device.Client.StartRecording()
            Dim id = CInt(device.WaitForEvent(Of YukonDataEventArgs)("FinishedMeasurement").Results("DgId"))
            ' The first clear drops the states recorded up to the measurement, so the wait for
            ' Ready cannot be satisfied by an earlier Ready.
            device.ClearRecorded()
            device.WaitForState(Of ReadyState)()
            ' The second clear leaves only the events and states of the download itself for the
            ' checks that follow.
            device.ClearRecorded()

            device.Client.DownloadWave(id)

            Dim wave = device.WaitForEvent(Of FullResolutionWaveAvailableEventArgs)("FullResolutionWaveAvailable")
            Dim voltage = DirectCast(Waves(wave.FullResWaveData)("MsVoltageWave"), Single())
            ' The chunks are joined into one wave of 1000 samples, and sample 109 is checked to
            ' three decimal places.
            Assert.Equal(1000, voltage.Length)
            Assert.Equal(80.9F, voltage(109), 3)
            ' The chunk counter used during the download is not kept in the result that is handed
            ' out.
            Assert.False(wave.FullResWaveData.ContainsKey("DgTotalChunks"))
            Dim progress = device.Events.Where(Function(x) x.Key = "FullResolutionWaveDownloadProgressChanged").
                Select(Function(x) DirectCast(x.Value, FullResolutionWaveDownloadProgressChangedEventArgs).Progress).ToList()
            ' Progress must end at 1.0, to six decimal places, after at least three reports, so
            ' the download was reported chunk by chunk.
            Assert.Equal(1.0, progress.Last(), 6)
            Assert.True(progress.Count >= 3)
            Assert.Contains(device.States, Function(x) TypeOf x Is DownloadingWaveState)
            ' Measuring is paused for each chunk and resumed afterwards, without a new exposure.
            device.WaitForState(Of ReadyState)()

            ' The device holds no measurement with this id.
            device.Client.DownloadWave(id + 100)

            ' The missing wave is reported with the id that was asked for.
            Assert.Equal(id + 100, device.WaitForEvent(Of FullResolutionWaveMissingEventArgs)("FullResolutionWaveMissing").NuggetRawId)
        End Using
    End Sub

    ''' <summary>
    ''' Serves a wave in two chunks; the user cancels while the second one is on its way.
    ''' </summary>
    Private Class WaveCancelledInSecondChunk
        Implements YukonProtocol.Contracts.IGetTheFullWavesOfAMeasurement

        ''' <summary>
        ''' The field is set after the sequence is built, because the sequence needs this command
        ''' and the command needs the sequence in order to cancel it.
        ''' </summary>
        Public Sequence As Sequences.GetWaveSequence

        Public Event ProgressChanged As EventHandler(Of YukonProtocol.Contracts.ProgressChangedEventArgs) Implements YukonProtocol.Contracts.IReportProgress.ProgressChanged

        Public Function Execute(measurementId As Integer) As YukonProtocol.Contracts.IdTupleDictionary Implements YukonProtocol.Contracts.IGetTheFullWavesOfAMeasurement.Execute
            ' The single-argument call is the same as asking for chunk 0.
            Return Execute(measurementId, 0)
        End Function

        Public Function Execute(measurementId As Integer, chunkIndex As Integer) As YukonProtocol.Contracts.IdTupleDictionary Implements YukonProtocol.Contracts.IGetTheFullWavesOfAMeasurement.Execute
            If chunkIndex > 0 Then
                ' Asking for a later chunk cancels the sequence and then fails the way a cancelled
                ' command does, imitating a user who cancels in the middle of a download.
                Sequence.Cancel()
                Throw New YukonProtocol.Contracts.Exceptions.CommandCanceledException()
            End If
            ' The first chunk carries an 8-byte wave of zeros as Base64 and announces two chunks
            ' in all, so the sequence asks for a second one.
            Dim waves As New YukonProtocol.Contracts.IdTupleDictionary From {{"MsVoltageWave", Convert.ToBase64String(New Byte(7) {})}}
            Return New YukonProtocol.Contracts.IdTupleDictionary From {
                {"WaveData", New YukonProtocol.Contracts.IdTupleDictionary From {{"DgTotalChunks", 2}, {"DgChunkIndex", 0}, {"Waves", waves}}}}
        End Function

        Public Sub Cancel() Implements YukonProtocol.Contracts.ICanBeCanceled.Cancel
        End Sub
    End Class

    <Fact>
    Public Sub CancellingAChunkedWaveDownloadGivesAnEmptyResult()
        Dim command As New WaveCancelledInSecondChunk
        Dim sequence As New Sequences.GetWaveSequence(New Dictionary(Of Type, YukonProtocol.Contracts.IExecuteACommand) From {
            {GetType(YukonProtocol.Contracts.IGetTheFullWavesOfAMeasurement), command}})
        command.Sequence = sequence

        ' The first chunk did arrive, yet the cancelled download gives an empty result, so partial
        ' data is thrown away.
        Assert.Empty(sequence.Execute(7))
    End Sub

    ''' <summary>
    ''' A cache of one measurement, whose waves fail to arrive.
    ''' </summary>
    Private Class OneCachedMeasurement
        Implements YukonProtocol.Contracts.IGetTheFirstMeasurement, YukonProtocol.Contracts.IDeleteAMeasurement,
            ICanBeExecutedWithParameterAndResult(Of Long, YukonProtocol.Contracts.IdTupleDictionary)

        ''' <summary>
        ''' Records whether the sequence asked for the measurement to be deleted.
        ''' </summary>
        Public Deleted As Boolean

        Public Function GetFirst() As YukonProtocol.Contracts.IdTupleDictionary Implements YukonProtocol.Contracts.IGetTheFirstMeasurement.Execute
            ' The cache holds a single measurement with DgId 7 under "Results".
            Return New YukonProtocol.Contracts.IdTupleDictionary From {{"Results", New YukonProtocol.Contracts.IdTupleDictionary From {{"DgId", 7}}}}
        End Function

        Public Sub Delete(measurementId As Long) Implements YukonProtocol.Contracts.IDeleteAMeasurement.Execute
            Deleted = True
        End Sub

        Public Function GetWaves(measurementId As Long) As YukonProtocol.Contracts.IdTupleDictionary Implements ICanBeExecutedWithParameterAndResult(Of Long, YukonProtocol.Contracts.IdTupleDictionary).Execute
            ' Fetching the waves always fails with an IOException.
            Throw New IO.IOException("The connection broke")
        End Function
    End Class

    <Fact>
    Public Sub ACachedMeasurementWhoseWavesFailToArriveStaysCached()
        Dim cache As New OneCachedMeasurement
        ' One object serves as three commands: two are found through the dictionary, and the wave
        ' fetch is passed as the last argument.
        Dim sequence As New Sequences.GetFirstCachedMeasurementSequence(New Dictionary(Of Type, YukonProtocol.Contracts.IExecuteACommand) From {
            {GetType(YukonProtocol.Contracts.IGetTheFirstMeasurement), cache}, {GetType(YukonProtocol.Contracts.IDeleteAMeasurement), cache}}, cache)

        Assert.Throws(Of IO.IOException)(Function() sequence.Execute())

        ' The sequence stopped at the failed fetch, so the measurement stays in the cache.
        Assert.False(cache.Deleted)
    End Sub

    Private Shared Function Crc(text As String) As String
        ' As the program's YukonFileTransferAdapter computes it.
        Return Hex(Crc32.HashToUInt32(Encoding.UTF8.GetBytes(text))).PadLeft(8, "0"c)
    End Function

    Private Shared Function FilePart(name As String, content As Byte(), append As Boolean) As YukonDataDictionary
        ' The content is sent as Base64, and its CRC is computed over that Base64 text rather than
        ' over the raw bytes.
        Dim text = Convert.ToBase64String(content)
        Return New YukonDataDictionary From {
            {"filename", name}, {"filename_crc", Crc(name)},
            {"filecontent", text}, {"filecontent_crc", Crc(text)}, {"append", append}}
    End Function

    <Fact>
    Public Sub FileTransferRunsThroughAndABadCrcEndsInAnAbort()
        Using device As New LoopbackDevice
            device.Connect()
            ' The announced 1000 bytes are sent as 800 and then 200.
            Dim transfer = New YukonDataDictionary From {{"transfer_type", "library_json"}, {"transfer_type_crc", Crc("library_json")}, {"transfer_bytes", 1000}}

            device.Client.InitializeFileTransfer(transfer)
            device.WaitForEvent(Of YukonDataEventArgs)("FileTransferInitialized")
            device.Client.TransferFile(FilePart("library.json", New Byte(799) {}, True))
            device.WaitForEvent(Of YukonDataEventArgs)("FileTransferred")
            device.Client.TransferFile(FilePart("library.json", New Byte(199) {}, True))
            ' The first FileTransferred event also matches by name, so the wait is for the event
            ' reporting all 1000 bytes received.
            device.WaitForEvent(Of YukonDataEventArgs)("FileTransferred", Function(x) CInt(x.Results("bytes_received")) = 1000)
            device.Client.FinalizeFileTransfer(New YukonDataDictionary From {{"transfer_type", "library_json"}, {"transfer_type_crc", Crc("library_json")}, {"delete_target", True}})
            ' The finalized byte count must be the sum of both parts, 1000, as a Long.
            Assert.Equal(1000L, CLng(device.WaitForEvent(Of YukonDataEventArgs)("FileTransferFinalized").Results("bytes")))
            ' Clearing here keeps the second transfer's waits from being met by events left over
            ' from the first.
            device.ClearRecorded()

            device.Client.InitializeFileTransfer(transfer)
            device.WaitForEvent(Of YukonDataEventArgs)("FileTransferInitialized")
            Dim damaged = FilePart("library.json", New Byte(9) {}, False)
            ' A content CRC that does not match the content must be refused.
            damaged("filecontent_crc") = "00000000"
            device.Client.TransferFile(damaged)

            ' The bad part puts the client into FileTransferFailedErrorState, and no
            ' FileTransferred event is raised for it.
            device.WaitForState(Of FileTransferFailedErrorState)()
            Assert.DoesNotContain(device.Events, Function(x) x.Key = "FileTransferred")
            device.Client.AbortFileTransfer()
            device.WaitForEvent(Of YukonDataEventArgs)("FileTransferAborted")
            ' Aborting the failed transfer brings the client back to Idle.
            device.WaitForState(Of IdleState)()
        End Using
    End Sub

    <Fact>
    Public Sub WithoutADeviceTheStartFailsAndALostConnectionIsReconnected()
        Using device As New LoopbackDevice(withServer:=False)
            device.Session.Start()

            device.WaitForState(Of ConnectionAbortedErrorState)()
            ' After half a second the client is still in ConnectionAbortedErrorState, so a failed
            ' start does not retry by itself.
            Thread.Sleep(500)
            Assert.IsType(Of ConnectionAbortedErrorState)(device.Client.State)

            device.StartServer()
            ' Connect calls Session.Start again, so starting once more recovers from the failed
            ' first start once a server is running.
            device.Connect()
            device.ClearRecorded()
            ' Stopping the server while the client is connected must lead to Reconnecting, and a
            ' server started on the same port brings the client back to Idle.
            device.Server.Stop()

            device.WaitForState(Of ReconnectingState)()
            device.StartServer()

            device.WaitForState(Of IdleState)()
        End Using
    End Sub

End Class
