Imports System.IO.Hashing
Imports System.Text
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The Yukon jobs through the program's own chain (CommandsFactory, keep-alive TCP transporter,
''' YukonSequenceFactory, YukonClient and its decorators) against the stand-in device on loopback.
''' </summary>
Public Class YukonClientTests

    Private Shared Function Waves(data As YukonDataDictionary) As YukonDataDictionary
        Return DirectCast(data("Waves"), YukonDataDictionary)
    End Function

    <Fact>
    Public Sub ConnectReachesIdleAndStopGoesOffline()
        Using device As New LoopbackDevice
            device.Connect()

            Assert.IsType(Of ConnectingState)(device.States.First())
            Assert.Contains(device.States, Function(x) TypeOf x Is OnlineState)
            ' The first polls also deliver the settings, battery and trigger mode.
            Dim settings = device.WaitForEvent(Of YukonSettingsChangedEventArgs)("SettingsChanged")
            Assert.Equal("Auto", settings.Settings("DgMeasurementMode"))
            Assert.Equal("High", device.WaitForEvent(Of YukonDataEventArgs)("BatteryDataChanged").Results("SysBatteryLevel"))

            device.ClearRecorded()
            device.Session.Stop()
            device.WaitForState(Of OfflineState)()
            Assert.Contains(device.States, Function(x) TypeOf x Is DisconnectingState)
        End Using
    End Sub

    <Fact>
    Public Sub RecordingDeliversTheFinishedMeasurementWithItsPreviewWave()
        Using device As New LoopbackDevice
            device.Connect()
            device.Client.StartRecording()

            Dim exposure = device.WaitForEvent(Of YukonDataEventArgs)("NewExposureStarted")
            Dim measurement = device.WaitForEvent(Of YukonDataEventArgs)("FinishedMeasurement")

            Assert.Equal(exposure.Results("DgId"), measurement.Results("DgId"))
            Assert.Equal(0.004, CDbl(measurement.Results("MsDose")), 6)
            Dim voltage = DirectCast(Waves(measurement.Results)("MsVoltageWave"), Single())
            Assert.Equal(100, voltage.Length)
            Assert.Equal(0.0F, voltage(0))
            Assert.Equal(80.0F, voltage(50))
            Assert.Contains(device.States, Function(x) TypeOf x Is MeasuringState)
            device.ClearRecorded()
            device.WaitForState(Of ReadyState)()

            device.Client.StopRecording()
            device.ClearRecorded()
            device.WaitForState(Of IdleState)()
        End Using
    End Sub

    <Fact>
    Public Sub FullResolutionWaveIsDownloadedInChunksAndAMissingWaveIsReported()
        Using device As New LoopbackDevice
            device.Connect()
            device.Client.StartRecording()
            Dim id = CInt(device.WaitForEvent(Of YukonDataEventArgs)("FinishedMeasurement").Results("DgId"))
            device.ClearRecorded()
            device.WaitForState(Of ReadyState)()
            device.ClearRecorded()

            device.Client.DownloadWave(id)

            Dim wave = device.WaitForEvent(Of FullResolutionWaveAvailableEventArgs)("FullResolutionWaveAvailable")
            Dim voltage = DirectCast(Waves(wave.FullResWaveData)("MsVoltageWave"), Single())
            Assert.Equal(1000, voltage.Length)
            Assert.Equal(80.9F, voltage(109), 3)
            Assert.False(wave.FullResWaveData.ContainsKey("DgTotalChunks"))
            Dim progress = device.Events.Where(Function(x) x.Key = "FullResolutionWaveDownloadProgressChanged").
                Select(Function(x) DirectCast(x.Value, FullResolutionWaveDownloadProgressChangedEventArgs).Progress).ToList()
            Assert.Equal(1.0, progress.Last(), 6)
            Assert.True(progress.Count >= 3)
            Assert.Contains(device.States, Function(x) TypeOf x Is DownloadingWaveState)
            ' Measuring is paused for each chunk and resumed afterwards, without a new exposure.
            device.WaitForState(Of ReadyState)()

            device.Client.DownloadWave(id + 100)

            Assert.Equal(id + 100, device.WaitForEvent(Of FullResolutionWaveMissingEventArgs)("FullResolutionWaveMissing").NuggetRawId)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsAreSetAndReadBackAndManualTriggeringRecords()
        Using device As New LoopbackDevice
            device.Connect()
            device.WaitForEvent(Of YukonSettingsChangedEventArgs)("SettingsChanged")
            device.ClearRecorded()

            device.Client.SetSettings(New YukonDataDictionary From {{"DgMeasurementMode", "Manual"}, {"DgMeasurementProfileFilePath", "Mammo.agp"}})
            device.Client.GetSettings()

            Dim settings = device.WaitForEvent(Of YukonSettingsChangedEventArgs)("SettingsChanged")
            Assert.Equal("Mammo.agp", settings.Settings("DgMeasurementProfileFilePath"))
            Assert.Equal("Manual", device.WaitForEvent(Of YukonDataEventArgs)("TriggerModeDataChanged", Function(x) CStr(x.Results("DgTriggerMode")) = "Manual").Results("DgTriggerMode"))
            Assert.Contains(device.States, Function(x) TypeOf x Is ApplyingSettingsState)

            ' In the manual mode a start only gets the digitizer ready; triggering records.
            device.Client.StartRecording()
            device.WaitForState(Of ReadyForExternalTriggerState)()
            device.Client.StartManualRecording()
            device.WaitForState(Of FreeRunMeasuringState)()
            Assert.DoesNotContain(device.Events, Function(x) x.Key = "FinishedMeasurement")
            device.Client.StopManualRecording()
            device.WaitForEvent(Of YukonDataEventArgs)("FinishedMeasurement")
        End Using
    End Sub

    <Fact>
    Public Sub ZeroStabilizingIsSkippedAndAPendingSleepIsCanceled()
        Using device As New LoopbackDevice
            device.Server.ZeroStabilizingDuration = TimeSpan.FromMinutes(5)
            device.Connect()
            device.Client.StartRecording()
            device.WaitForState(Of ZeroStabilizingState)()
            Dim remaining = device.WaitForEvent(Of YukonDataEventArgs)("ZeroStabilizingCountdownDurationDataChanged")
            Assert.True(CInt(remaining.Results("DgRemainingZeroStabilizingDuration")) > 200)

            device.Client.SkipZeroStabilizing()

            device.WaitForEvent(Of YukonDataEventArgs)("FinishedMeasurement")
            device.ClearRecorded()
            device.WaitForState(Of ReadyState)()
            device.Client.StopRecording()
            device.WaitForState(Of StoppingState)()
            device.ClearRecorded()
            device.Server.IdlePollsUntilSleepPending = 2

            device.WaitForState(Of SleepPendingState)()
            Assert.True(CInt(device.WaitForEvent(Of YukonDataEventArgs)("PendingSleepTimeDataChanged").Results("SysSecondsUntilSleeping")) > 0)
            device.Server.IdlePollsUntilSleepPending = 1000
            device.ClearRecorded()

            device.Client.CancelPendingSleep()

            device.WaitForState(Of IdleState)()
            Assert.DoesNotContain(device.States, Function(x) TypeOf x Is SleepPendingState)
        End Using
    End Sub

    <Fact>
    Public Sub ReanalyzingRawDataDeliversNewResultsWithTheirWave()
        Using device As New LoopbackDevice
            device.Server.ZeroStabilizingDuration = TimeSpan.Zero
            device.Connect()
            device.Client.StartRecording()
            Dim rawFile = device.WaitForEvent(Of YukonDataEventArgs)("FinishedMeasurement").Results("DgRawRecordingFileId")

            device.Client.ReanalizeRawData(New YukonDataDictionary From {{"DgMeasurementProfileFilePath", "Mammo.agp"}, {"DgRawReplayFilePath", rawFile}})

            Dim results = device.WaitForEvent(Of YukonDataEventArgs)("ReanalizingRawDataFinished").Results
            Assert.True(results.ContainsKey("DgId"))
            Assert.Equal(100, DirectCast(Waves(results)("MsRateWave"), Single()).Length)
            Assert.Contains(device.States, Function(x) TypeOf x Is ReanalizingRawDataState)
        End Using
    End Sub

    Private Shared Function Crc(text As String) As String
        ' As the program's YukonFileTransferAdapter computes it.
        Return Hex(Crc32.HashToUInt32(Encoding.UTF8.GetBytes(text))).PadLeft(8, "0"c)
    End Function

    Private Shared Function FilePart(name As String, content As Byte(), append As Boolean) As YukonDataDictionary
        Dim text = Convert.ToBase64String(content)
        Return New YukonDataDictionary From {
            {"filename", name}, {"filename_crc", Crc(name)},
            {"filecontent", text}, {"filecontent_crc", Crc(text)}, {"append", append}}
    End Function

    <Fact>
    Public Sub FileTransferRunsThroughAndABadCrcEndsInAnAbort()
        Using device As New LoopbackDevice
            device.Connect()
            Dim transfer = New YukonDataDictionary From {{"transfer_type", "library_json"}, {"transfer_type_crc", Crc("library_json")}, {"transfer_bytes", 1000}}

            device.Client.InitializeFileTransfer(transfer)
            device.WaitForEvent(Of YukonDataEventArgs)("FileTransferInitialized")
            device.Client.TransferFile(FilePart("library.json", New Byte(799) {}, True))
            device.WaitForEvent(Of YukonDataEventArgs)("FileTransferred")
            device.Client.TransferFile(FilePart("library.json", New Byte(199) {}, True))
            device.WaitForEvent(Of YukonDataEventArgs)("FileTransferred", Function(x) CInt(x.Results("bytes_received")) = 1000)
            device.Client.FinalizeFileTransfer(New YukonDataDictionary From {{"transfer_type", "library_json"}, {"transfer_type_crc", Crc("library_json")}, {"delete_target", True}})
            Assert.Equal(1000L, CLng(device.WaitForEvent(Of YukonDataEventArgs)("FileTransferFinalized").Results("bytes")))
            device.ClearRecorded()

            device.Client.InitializeFileTransfer(transfer)
            device.WaitForEvent(Of YukonDataEventArgs)("FileTransferInitialized")
            Dim damaged = FilePart("library.json", New Byte(9) {}, False)
            damaged("filecontent_crc") = "00000000"
            device.Client.TransferFile(damaged)

            device.WaitForState(Of FileTransferFailedErrorState)()
            Assert.DoesNotContain(device.Events, Function(x) x.Key = "FileTransferred")
            device.Client.AbortFileTransfer()
            device.WaitForEvent(Of YukonDataEventArgs)("FileTransferAborted")
            device.WaitForState(Of IdleState)()
        End Using
    End Sub

    <Fact>
    Public Sub WithoutADeviceTheStartFailsAndALostConnectionIsReconnected()
        Using device As New LoopbackDevice(withServer:=False)
            device.Session.Start()

            device.WaitForState(Of ConnectionAbortedErrorState)()
            Thread.Sleep(500)
            Assert.IsType(Of ConnectionAbortedErrorState)(device.Client.State)

            device.StartServer()
            device.Connect()
            device.ClearRecorded()
            device.Server.Stop()

            device.WaitForState(Of ReconnectingState)()
            device.StartServer()

            device.WaitForState(Of IdleState)()
        End Using
    End Sub

End Class
