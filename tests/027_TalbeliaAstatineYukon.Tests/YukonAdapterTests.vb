Imports System.Collections.Concurrent
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Yukon
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the stand-in device reports, through the Yukon client and 027's dispatchers, converters
''' and translators, as the program's adapters (026's YukonDeviceModel) join them.
''' </summary>
Public Class YukonAdapterTests

    ''' <summary>
    ''' The condition is checked once before any sleep, so a condition that is already true returns
    ''' at once. Otherwise it is polled every 20 ms against a wall-clock deadline of about 8
    ''' seconds. The what text goes into the TimeoutException message.
    ''' </summary>
    Private Shared Sub WaitUntil(condition As Func(Of Boolean), what As String)
        Dim deadline = DateTime.Now + TimeSpan.FromSeconds(8)
        While Not condition()
            If DateTime.Now > deadline Then Throw New TimeoutException("Waited in vain for " & what)
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' As 026's MeasurementRecorderAdapter fills a measurement from a client's results.
    ''' </summary>
    Private Shared Function ToMeasurement(results As YukonDataDictionary, waveTranslators As IMeasurementWaveResultTranslatorFactory) As SingleMeasurement
        ' Two translators fill the same measurement: first the scalar results, then the waves.
        Dim measurement As New SingleMeasurement()
        Dim converter As New YukonDataToRawResultsConverter()
        Dim translator As New MeasurementResultTranslator(measurement)
        ' This call converts the dictionary while it still holds its "Waves" entry.
        translator.UpdateResults(converter.Convert(results))
        ' The results must hold a "Waves" entry that is a YukonDataDictionary, or this cast fails.
        Dim waves = DirectCast(results("Waves"), YukonDataDictionary)
        ' The entry is removed from the caller's own dictionary, which here is the event's
        ' Results. A second call with the same dictionary would find no "Waves".
        results.Remove("Waves")
        ' The wave translator receives the results without their waves, plus the waves converted
        ' on their own.
        waveTranslators.Create(measurement).UpdateWaveResults(converter.Convert(results), converter.Convert(waves))
        Return measurement
    End Function

    Private Shared Function Item(measurement As SingleMeasurement, type As ItemType) As MeasurementItem
        ' Single throws unless the collection holds exactly one item of that type.
        Return measurement.MeasurementItemCollection.Items(type).Single()
    End Function

    <Fact>
    Public Sub AFinishedRecordingBecomesASingleMeasurementWithItsPreviewWaves()
        Using device As New LoopbackDevice
            Dim reports As New UiThreadReports(device.Client)
            Dim states As New ConcurrentQueue(Of YukonState)
            Dim finished As New ConcurrentQueue(Of (Sender As Object, ThreadId As Integer, Args As YukonDataEventArgs))
            ' Both dispatchers subscribe to reports, not to the client. Their events therefore
            ' start on UiThread.
            Using stateDispatcher As New YukonStateEventDispatcher(reports), measurementDispatcher As New YukonMeasurementEventDispatcher(reports)
                ' YukonStateMap turns the state object's type into the YukonState value that the
                ' assertion compares.
                AddHandler stateDispatcher.StateChanged, Sub(s, e) states.Enqueue(YukonStateMap.Default(e.State.GetType()))
                AddHandler measurementDispatcher.FinishedMeasurement, Sub(s, e) finished.Enqueue((s, Thread.CurrentThread.ManagedThreadId, e))
                ' Connect comes after the handlers are attached, so the Connecting state is
                ' recorded too.
                device.Connect()
                measurementDispatcher.StartRecording()
                WaitUntil(Function() finished.Any(), "the finished measurement")
                device.ClearRecorded()
                device.WaitForState(Of ReadyState)()
                ' Recording is stopped through the client directly, once the device is back in
                ' ReadyState.
                device.Client.StopRecording()

                ' Distinct keeps the order in which each state first appeared, so repeated reports
                ' of one state collapse. The first five distinct states must come in exactly this
                ' order.
                Assert.Equal(New YukonState() {YukonState.Connecting, YukonState.Connected, YukonState.ZeroInitializing, YukonState.Ready, YukonState.Measuring},
                             states.Distinct().Take(5).ToArray())
                ' The sender is the dispatcher itself, not the client or reports.
                Assert.Same(measurementDispatcher, finished.Single().Sender)
                Assert.Equal(UiThread.ManagedThreadId, finished.Single().ThreadId)
                ' The preview translator factory decides which wave result translator fills the
                ' waves.
                Dim measurement = ToMeasurement(finished.Single().Args.Results, New MeasurementWaveResultTranslatorFactory(Of MeasurementPreviewWaveResultTranslator))

                Dim dose = Item(measurement, ItemTypes.Dose)
                Assert.Same(Sensors.Multi, dose.IdentifierTriple.SensorType)
                ' The dose is compared to six decimal places and must be in gray.
                Assert.Equal(0.004, DirectCast(dose.Result, ValueOfDouble).Data, 6)
                Assert.Same(StandardUnits.Gray, DirectCast(dose.Result, ValueOfDouble).Unit)
                Assert.Equal(80450.0, CDbl(Item(measurement, ItemTypes.KiloVoltPeak).Result.Data))
                Assert.Equal(MeasurementHealth.Healthy, measurement.MeasurementHealth)
                ' The preview is every tenth sample: 100 samples per second, the trigger at sample 10.
                Dim voltage = DirectCast(Item(measurement, ItemTypes.KVWave).Result, ValueOfWave)
                Assert.Equal(100, voltage.Data.Wave.Length)
                Assert.Equal(80000.0F, voltage.Data.Wave(10))
                ' Trigger at sample 10 and 100 samples per second: the wave starts 10 / 100 = 0.1
                ' s before the trigger, hence −0.1.
                Assert.Equal(-0.1, voltage.Data.StartTime, 6)
                Assert.IsType(Of NuggetPreviewWave)(voltage.AlteredWave)
                Assert.Equal(5.0F / 1000, DirectCast(Item(measurement, ItemTypes.DoseRateWave).Result, ValueOfWave).Data.Wave(10))
                Dim post = DirectCast(Item(measurement, ItemTypes.PostMainSignalInterval).Result, ValueOfTimeInterval)
                Assert.Equal(0.8, post.Data.StartTime, 6)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ADownloadedFullResolutionWaveBecomesAFullWave()
        Using device As New LoopbackDevice
            device.Connect()
            device.Client.StartRecording()
            ' The id of the finished recording is kept so that its wave can be requested once the
            ' device is idle.
            Dim id = CInt(device.WaitForEvent(Of YukonDataEventArgs)("FinishedMeasurement").Results("DgId"))
            device.ClearRecorded()
            device.WaitForState(Of ReadyState)()
            device.Client.StopRecording()
            device.ClearRecorded()
            ' The download is requested only after StopRecording has brought the device to
            ' IdleState.
            device.WaitForState(Of IdleState)()
            device.Client.DownloadWave(id)
            Dim wave = device.WaitForEvent(Of FullResolutionWaveAvailableEventArgs)("FullResolutionWaveAvailable")

            ' The downloaded data goes through the same path as a live result, but with the
            ' full-wave translator factory.
            Dim measurement = ToMeasurement(wave.FullResWaveData, New MeasurementWaveResultTranslatorFactory(Of MeasurementFullWaveResultTranslator))

            Dim voltage = DirectCast(Item(measurement, ItemTypes.KVWave).Result, ValueOfWave)
            Assert.Equal(1000, voltage.Data.Wave.Length)
            ' The sample is compared to one decimal place.
            Assert.Equal(80900.0F, voltage.Data.Wave(109), 1)
            ' 0.001 s per sample gives 1000 samples per second, so the 1000 samples span one
            ' second.
            Assert.Equal(0.001, voltage.Data.SampleInterval, 9)
            Assert.IsType(Of IdentityWave)(voltage.AlteredWave)
        End Using
    End Sub

    <Fact>
    Public Sub BatterySleepTriggerModeAndZeroStabilizingDataReachTheirDispatchers()
        ' withServer:=False lets the test build its own server before anything connects. That
        ' server has a 2 s zero-stabilizing duration and 10 idle polls until sleep is pending, and
        ' it listens on the device's port.
        Using device As New LoopbackDevice(withServer:=False)
            device.Server = New YukonTcpServer With {.ZeroStabilizingDuration = TimeSpan.FromSeconds(2), .IdlePollsUntilSleepPending = 10}
            device.Server.Start(device.Port)
            Dim reports As New UiThreadReports(device.Client)
            Dim received As New ConcurrentDictionary(Of String, YukonDataEventArgs)
            Dim onUiThread As New ConcurrentBag(Of Boolean)
            Using battery As New YukonBatteryDataEventDispatcher(reports),
                  sleep As New YukonPendingSleepTimeDataEventDispatcher(reports),
                  triggerMode As New YukonTriggerModeEventDispatcher(reports),
                  zeroStabilizing As New YukonZeroStabilizingCountdownDurationDataEventDispatcher(reports)
                ' record builds one handler per dispatcher. The handler adds False to onUiThread
                ' when the sender is not that dispatcher or the thread is not UiThread. TryAdd
                ' keeps only the first report for each name, so later reports do not replace the
                ' one checked below.
                Dim record = Function(name As String, dispatcher As Object) _
                    New EventHandler(Of YukonDataEventArgs)(Sub(s, e)
                                                                 onUiThread.Add(s Is dispatcher AndAlso Thread.CurrentThread.ManagedThreadId = UiThread.ManagedThreadId)
                                                                 received.TryAdd(name, e)
                                                             End Sub)
                AddHandler battery.BatteryDataChanged, record("battery", battery)
                AddHandler sleep.PendingSleepTimeDataChanged, record("sleep", sleep)
                AddHandler triggerMode.TriggerModeDataChanged, record("triggerMode", triggerMode)
                AddHandler zeroStabilizing.ZeroStabilizingCountdownDurationDataChanged, record("zeroStabilizing", zeroStabilizing)

                device.Connect()
                device.Client.StartRecording()
                ' The countdown arrives while recording, so recording is stopped only after it has
                ' been seen.
                WaitUntil(Function() received.ContainsKey("zeroStabilizing"), "the zero-stabilizing countdown")
                device.Client.StopRecording()
                ' Count = 4 needs a report under every name, and the sleep report is the one
                ' expected last.
                WaitUntil(Function() received.Count = 4, "the pending sleep")

                ' An empty bag would also pass, but the wait for four reports puts at least four
                ' entries in it.
                Assert.DoesNotContain(False, onUiThread)
                Dim batteryData = YukonBatteryDataConverter.Convert(received("battery").Results)
                Assert.Equal(YukonBatteryLevel.High, batteryData.BatteryLevel)
                Assert.False(batteryData.BatteryIsCharging)
                ' InRange is inclusive: 55 to 60 seconds left are all accepted.
                Assert.InRange(YukonPendingSleepTimeDataConverter.Convert(received("sleep").Results).SecondsLeftUntilSleep, 55, 60)
                Assert.Equal("Automatic", received("triggerMode").Results("DgTriggerMode"))
                ' With the 2 s duration set above, the remaining seconds must be 1 or 2.
                Assert.InRange(YukonZeroStabilizingCountdownDurationDataConverter.Convert(received("zeroStabilizing").Results).RemainingStabilizingSeconds, 1, 2)

                ' After Dispose a dispatcher no longer hands on the client's reports.
                battery.Dispose()
                ' The dictionary is cleared after Dispose, so only reports raised afterwards
                ' count.
                received.Clear()
                ' A new trigger-mode report shows that polling goes on and the other dispatchers
                ' still deliver.
                WaitUntil(Function() received.ContainsKey("triggerMode"), "the next poll")
                ' The extra 300 ms gives any battery report from the same polls time to pass
                ' through UiThread before the check.
                Thread.Sleep(300)
                Assert.False(received.ContainsKey("battery"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ErrorFlagsOfADeviceResultBecomeTheirErrorTexts()
        ' No device is involved here: a hand-built dictionary goes straight through the converter
        ' and the translator.
        Dim measurement As New SingleMeasurement()
        Dim results As New YukonDataDictionary From {
            {"DgId", 7}, {"DgHasError", True}, {"MsIsOutOfRange", True}, {"IcIsSignalTooLow", True}, {"Dg:RoiTooNarrow:1", True}}

        Dim translator As New MeasurementResultTranslator(measurement)
        translator.UpdateResults(New YukonDataToRawResultsConverter().Convert(results))

        Assert.Equal(MeasurementHealth.Errors, measurement.MeasurementHealth)
        ' The general text leads; the Multi sensor's out-of-range flag gets its sensor's own text
        ' instead of the general one.
        Assert.Equal("Measurement error unknown" & vbCrLf & "Measurement error signal is too low" & vbCrLf & "Measurement error agms out of range",
                     Item(measurement, ItemTypes.ErrorMessage).Result.Data)
        ' The key with the ":1" suffix fills the item for the first region of interest, apart from
        ' the general error message.
        Assert.Equal("Measurement error region of interest too narrow", Item(measurement, ItemTypes.ErrorMessageRoi1).Result.Data)
    End Sub

    ''' <summary>
    ''' A library entry of a type the program does not know is left out, and the profiles beside
    ''' it still arrive.
    ''' </summary>
    <Fact>
    Public Sub AProfileLibraryEntryOfAnUnknownTypeIsLeftOut()
        ' The JSON holds two items, a profile and a separator. Only the profile's type is one that
        ' the converter keeps.
        Dim tree = New ProfileTreeConverter().Convert(
            "{""payload"":{""header"":{""schemaVersion"":""1"",""fileVersion"":""2.0"",""releaseDate"":""2026-01-01""}," &
            """items"":{""a"":{""type"":""profile"",""id"":""p1"",""order"":1,""label"":""Chest"",""profile"":""chest""}," &
            """b"":{""type"":""separator"",""id"":""s1"",""order"":2}}}}")

        ' Single fails if the separator also became an entry, or if the profile was lost.
        Assert.Equal("p1", tree.Entries.Single().Id)
    End Sub

    <Fact>
    Public Sub ADeviceOfVersion115KeepsTheStandardEndOfExposureDelays()
        Dim converter = YukonSettingsConverterFactory.Create(New YukonDataDictionary From {{"DgNuggetVersion", "1.15"}})
        ' Assert.Same checks reference identity, so the converter must hand out the factory's own
        ' standard array, not an equal copy.
        Assert.Same(YukonSettingsFactory.StandardEndOfExposureDelayValues, converter.EndOfExposureDelaySettings)
    End Sub

    <Fact>
    Public Sub AFailedWifiConnectionIsAnErrorState()
        Assert.True(YukonStateChecker.IsErrorState(YukonStateMap.Default(GetType(WifiConnectionErrorState))))
    End Sub

    <Fact>
    Public Sub TheDnsResolverFindsTheStandInAdvertisedOnThisMachine()
        ' The multicast service is limited to loopback interfaces and IPv4, so the advertisement
        ' is answered only on this machine.
        Using mdns As New Makaretu.Dns.MulticastService(Function(x) Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces().
                                                            Where(Function(n) n.NetworkInterfaceType = Net.NetworkInformation.NetworkInterfaceType.Loopback)) With {.UseIpv6 = False},
              discovery As New Makaretu.Dns.ServiceDiscovery(mdns)
            discovery.Advertise(New Makaretu.Dns.ServiceProfile("YukonStandIn", "_ag_yukon._tcp", 48879, {Net.IPAddress.Loopback}))
            ' The service starts after the profile is advertised, so it can answer queries for the
            ' profile as soon as it runs.
            mdns.Start()

            ' The asynchronous scan is waited for synchronously, because the test method itself is
            ' synchronous.
            Dim addresses = New YukonDeviceScanner(New DnsServiceResolver()).ScanAsync().GetAwaiter().GetResult()

            ' Exactly one address is expected, the loopback one.
            Assert.Equal({Net.IPAddress.Loopback}, addresses)
        End Using
    End Sub
End Class
