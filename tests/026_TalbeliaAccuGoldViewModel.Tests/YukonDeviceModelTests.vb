Imports System.Collections.Concurrent
Imports System.IO.Abstractions
Imports System.Net
Imports System.Threading
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.AccuGold.ViewModel.Messages.Session
Imports Talbelia.AccuGold.ViewModel.ViewModels.AppMenu
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Connection
Imports Talbelia.AccuGold.ViewModel.ViewModels.Device.Settings
Imports Talbelia.AccuGold.ViewModel.YukonAdapters
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Yukon
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' YukonDeviceModel as the locator builds it (Messenger.Default, the scanner's port for USB, port
''' 47806 for the API), against the stand-in device, driven by the messages the view models send.
''' </summary>
<Collection("Yukon device")>
Public Class YukonDeviceModelTests
    Implements IDisposable

    Private ReadOnly _states As New ConcurrentQueue(Of YukonState)
    Private ReadOnly _connection As New ConcurrentQueue(Of ConnectionStatus)
    Private ReadOnly _reportedSettings As New ConcurrentQueue(Of List(Of YukonSetting))
    Private ReadOnly _recorded As New ConcurrentQueue(Of SingleMeasurement)
    Private ReadOnly _triggerModes As New ConcurrentQueue(Of YukonTriggerMode)
    Private _server As YukonTcpServer
    Private _model As YukonDeviceModel
    Private _settingsWrapper As SettingsWrapper

    Public Sub New()
        DeviceUiThread.TakeOverDispatcherHelper()
        While DeviceUiThread.Errors.TryDequeue(Nothing)
        End While
        ' The trial mode adapter's answer: an active trial with measurements left.
        Messenger.Default.Register(Of GetTrialModeMessage)(Me, Sub(m) m.Execute(New TrialMode(5, True)))
        Messenger.Default.Register(Of YukonStateChangedMessage)(Me, Sub(m) _states.Enqueue(m.Content))
        Messenger.Default.Register(Of DeviceConnectionStateChangedMessage)(Me, Sub(m) _connection.Enqueue(m.Content))
        Messenger.Default.Register(Of YukonSettingsChangedMessage)(Me, Sub(m) _reportedSettings.Enqueue(m.Content))
        Messenger.Default.Register(Of CurrentMeasurementRenewed)(Me, Sub(m) _recorded.Enqueue(m.Content))
        Messenger.Default.Register(Of YukonTriggerModeChangedMessage)(Me, Sub(m) _triggerModes.Enqueue(m.Content))
    End Sub

    ''' <summary>
    ''' The UI dispatcher as the Model sees it: work is queued to the UI thread (BeginInvoke), so
    ''' what fails there under Mono does not break the adapter that sent the message.
    ''' </summary>
    Private Class PostingDispatcher
        Implements IAmADispatcherHelper
        Public Sub CheckBeginInvokeOnUI(action As Action) Implements IAmADispatcherHelper.CheckBeginInvokeOnUI
            DeviceUiThread.Post(action)
        End Sub
        Public Sub Initialize() Implements IAmADispatcherHelper.Initialize
        End Sub
        Public Sub Reset() Implements IAmADispatcherHelper.Reset
        End Sub
        Public Function RunAsync(action As Action) As Windows.Threading.DispatcherOperation Implements IAmADispatcherHelper.RunAsync
            DeviceUiThread.Post(action)
            Return Nothing
        End Function
    End Class

    Private Sub WaitUntil(condition As Func(Of Boolean), what As String)
        Dim deadline = DateTime.Now + TimeSpan.FromSeconds(10)
        While Not condition()
            If DateTime.Now > deadline Then
                Throw New TimeoutException("Waited in vain for " & what & "; states: " & String.Join(", ", _states) & "; UI thread errors: " & String.Join(" | ", DeviceUiThread.Errors.Select(Function(x) x.ToString())))
            End If
            Thread.Sleep(20)
        End While
    End Sub

    Private Shared Sub Send(Of T)(message As T)
        DeviceUiThread.Run(Sub() Messenger.Default.Send(message))
    End Sub

    ''' <summary>
    ''' Builds the model as InitializeYukonDevice does and opens the connection as the device bar does.
    ''' </summary>
    Private Sub Open(interfaceType As ConnectionInterfaceType, endpoint As IPAddress)
        Dim settings = YukonConnectionSettings.ForTcpConnection(interfaceType, AutoQuickStartDecider.GetFailing(), endpoint, YukonPortScanner.Default)
        _settingsWrapper = New SettingsWrapper(New NativeSettings())
        _model = New YukonDeviceModel(settings, _settingsWrapper, Messenger.Default)
        DeviceUiThread.RaiseClientEventsOnUiThread(_model)
        Send(New RequestOpenDeviceConnectionMessage())
    End Sub

    ''' <summary>
    ''' Waits, as the device bar does, for the first settings the idle device reports.
    ''' </summary>
    Private Sub WaitUntilConnected()
        WaitUntil(Function() _states.Contains(YukonState.Connected) AndAlso _reportedSettings.Any(), "the connected device's settings")
    End Sub

    ''' <summary>As 001 starts the USB bridge: on the port the scanner finds free.</summary>
    Private Sub StartUsbStandIn(Optional idlePollsUntilSleepPending As Integer = 1000)
        _server = New YukonTcpServer With {.IdlePollsUntilSleepPending = idlePollsUntilSleepPending, .ZeroStabilizingDuration = TimeSpan.Zero}
        _server.Start(YukonPortScanner.Default.ScanNextFreePort())
        Open(ConnectionInterfaceType.USB, IPAddress.Loopback)
        WaitUntilConnected()
    End Sub

    ''' <summary>
    ''' As the menu bar starts a manual measurement: the mode, then the start; the manual recording
    ''' controls apply once the device reports the manual trigger mode and is ready.
    ''' </summary>
    Private Sub StartManualMeasuring()
        Send(New RequestSetSettingsMessage(ItemTypes.MeasurementMode, YukonSettingsFactory.StandardMeasurementModeManualValue))
        Send(New RequestStartRecordingMessage())
        WaitUntil(Function() _triggerModes.Contains(YukonTriggerMode.Manual) AndAlso _states.Reverse().TakeWhile(Function(s) s <> YukonState.ZeroInitializing).Contains(YukonState.Ready), "the device ready for a manual exposure")
    End Sub

    <Fact>
    Public Sub UsbConnectionToTheBridgePortConnectsReportsItsStateAndDisconnects()
        StartUsbStandIn()

        Assert.Equal(New YukonState() {YukonState.Connecting, YukonState.Connected}, _states.Distinct().Take(2).ToArray())
        Assert.Equal(ConnectionStatus.Online, _connection.Last())
        Send(New RequestCloseDeviceConnectionMessage())
        WaitUntil(Function() _connection.Last() = ConnectionStatus.Offline, "the closed connection")
    End Sub

    ''' <summary>001's start tries the next port when the bridge cannot listen on the scanned one.</summary>
    <Fact>
    Public Sub StartingTheBridgeOnAPortAnotherServerListensOnFails()
        _server = New YukonTcpServer
        Dim port = YukonPortScanner.Default.ScanNextFreePort()
        _server.Start(port)

        Using second As New YukonTcpServer
            Assert.Throws(Of YukonTcpServerException)(Sub() second.Start(port))
        End Using
    End Sub

    ''' <summary>
    ''' The connection panel names the USB device by the digitizer's SensorID item, and the settings
    ''' adapter remembers the same serial.
    ''' </summary>
    <Fact>
    Public Sub TheDeviceSerialReachesTheDevicePanelAndIsRemembered()
        Dim infos As New ConcurrentQueue(Of YukonDeviceInfos)
        Messenger.Default.Register(Of YukonDeviceInfoChangedMessage)(Me, Sub(m) infos.Enqueue(m.Content))
        Dim applicationSettings As New SettingsWrapper(New NativeSettings())
        applicationSettings.LastDeviceSerial = ""

        StartUsbStandIn()

        WaitUntil(Function() infos.Any(), "the device infos")
        Dim serial = infos.Last().Infos.Single(Function(i) i.IdentifierTriple.Equals(New Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple(ItemTypes.SensorID, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice)))
        Assert.Equal("YUKON-STAND-IN", serial.Result.Data)
        Assert.Equal("YUKON-STAND-IN", _settingsWrapper.LastDeviceSerial)
    End Sub

    ''' <summary>WPF's clipboard cannot run here: the text the dashboard copies.</summary>
    Private Class RecordingClipboard
        Implements IWrapTheClipboard
        Public Text As String
        Public Sub Clear() Implements IWrapTheClipboard.Clear
            Text = Nothing
        End Sub
        Public Sub SetText(text As String) Implements IWrapTheClipboard.SetText
            Me.Text = text
        End Sub
    End Class

    ''' <summary>The device dashboard as the locator builds it, with the test's clipboard.</summary>
    Private Shared Function NewDeviceDashboard(clipboard As IWrapTheClipboard) As DeviceDashboardViewModel
        Dim dashboard As DeviceDashboardViewModel = Nothing
        DeviceUiThread.Run(Sub() dashboard = New DeviceDashboardViewModel(Messenger.Default, clipboard, New FileSystem()))
        Return dashboard
    End Function

    <Fact>
    Public Sub TheDeviceDashboardListsTheUsbDigitizerWithItsSensorAndCopiesItsInfos()
        Dim clipboard As New RecordingClipboard()
        Dim dashboard = NewDeviceDashboard(clipboard)
        Try
            StartUsbStandIn()

            WaitUntil(Function() dashboard.IsAgdmConnected, "the digitizer on the dashboard")
            Assert.All(dashboard.CurrentDeviceInfos.InfoItems, Sub(i) Assert.NotEmpty(i.Value))
            Assert.Equal("MS-STAND-IN", dashboard.CurrentSensorInfos.Single().SensorSerial.Value)
            DeviceUiThread.Run(Sub() dashboard.CopyInfosToClipboardCommand.Execute(Nothing))
            Assert.Contains(vbTab & "YUKON-STAND-IN", clipboard.Text)
        Finally
            DeviceUiThread.Run(Sub() dashboard.Cleanup())
        End Try
    End Sub

    ''' <summary>
    ''' Over Wi-Fi to the stand-in as the Touch device (as the console runs it on the Wi-Fi port),
    ''' whose profile library is older than the local library.json.
    ''' </summary>
    <Fact>
    Public Sub TheDeviceDashboardOffersTheTouchDeviceTheNewerLocalProfileLibrary()
        Dim libraryJson = IO.Path.Combine(ViewModels.Helpers.ResourcesPathHelper.YukonResourcesPath, "library.json")
        Dim keptJson = libraryJson & "_" & Guid.NewGuid().ToString("N")
        If IO.File.Exists(libraryJson) Then IO.File.Move(libraryJson, keptJson)
        Dim outdated As New ConcurrentQueue(Of YukonDeviceProfileLibraryOutdatedMessage)
        Messenger.Default.Register(Of YukonDeviceProfileLibraryOutdatedMessage)(Me, Sub(m) outdated.Enqueue(m))
        Dim dashboard = NewDeviceDashboard(New RecordingClipboard())
        Try
            IO.Directory.CreateDirectory(ViewModels.Helpers.ResourcesPathHelper.YukonResourcesPath)
            IO.File.WriteAllText(libraryJson, "{""payload"":{""header"":{""schemaVersion"":""1"",""fileVersion"":""2.0"",""releaseDate"":""2026-01-01""},""items"":{}}}")
            _server = New YukonTcpServer With {.ModuleType = "T3", .ConnectionType = "Wi-Fi"}
            _server.Start(48879)
            Open(ConnectionInterfaceType.WifiAccessPoint, IPAddress.Loopback)

            WaitUntil(Function() dashboard.IsAgTouch3Connected, "the Touch device on the dashboard")
            Assert.True(DirectCast(dashboard.CurrentDeviceInfos, DeviceDashboardTouch3ViewModel).IsUpdateAvailable)
            Assert.NotEmpty(outdated)
        Finally
            DeviceUiThread.Run(Sub() dashboard.Cleanup())
            IO.File.Delete(libraryJson)
            If IO.File.Exists(keptJson) Then IO.File.Move(keptJson, libraryJson)
        End Try
    End Sub

    ''' <summary>As the calibrations view model offers them and sends the one picked.</summary>
    <Fact>
    Public Sub TheCalibrationListArrivesAndAChosenCalibrationComesBackSelected()
        Dim calibrations As New ConcurrentQueue(Of YukonCalibrationsChangedMessage)
        Messenger.Default.Register(Of YukonCalibrationsChangedMessage)(Me, Sub(m) calibrations.Enqueue(m))
        StartUsbStandIn()
        WaitUntil(Function() calibrations.Any(), "the calibrations")
        Dim offered = calibrations.Last()
        Assert.Equal(3, offered.Calibrations.Count)
        Assert.Equal(offered.Calibrations(0).Id, offered.SelectedCalibration.Id)

        Dim chosen = offered.Calibrations(1).Id
        Send(New RequestSetSettingsMessage(ItemTypes.CalibrationGuid, New ValueOfString(chosen)))

        WaitUntil(Function() calibrations.Last().SelectedCalibration?.Id = chosen, "the chosen calibration selected")
    End Sub

    <Fact>
    Public Sub AManualRecordingRecordsAfterTheProgramSetsManualMode()
        StartUsbStandIn()

        StartManualMeasuring()
        Send(New RequestManualStartRecordingMessage())
        WaitUntil(Function() _states.Last() = YukonState.Measuring, "the manual exposure")
        Send(New RequestManualStopRecordingMessage())

        WaitUntil(Function() _recorded.Any(Function(m) m.MeasurementState = MeasurementState.Finished), "the recorded measurement")
        Send(New RequestStopRecordingMessage())
        Assert.Equal(0.004, CDbl(_recorded.Last().MeasurementItemCollection.Items(ItemTypes.Dose).First().Result.Data), 6)
    End Sub

    ''' <summary>
    ''' As the locator switches: the connection closes, the old model is disposed and a new one
    ''' connects. The old client then holds no request it was sent, and none reaches it with a refusal.
    ''' </summary>
    <Fact>
    Public Sub AfterAConnectionSwitchOnlyTheNewDeviceAnswers()
        StartUsbStandIn()
        Dim oldClient = GetType(YukonDeviceModel).GetField("_yukonClient", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(_model)
        Send(New RequestCloseDeviceConnectionMessage())
        _model.Dispose()
        _server.Dispose()
        Dim pendingBefore = PendingRequests(oldClient)
        While _states.TryDequeue(Nothing)
        End While
        StartUsbStandIn()

        Send(New RequestSkipStabilizationMessage())
        Send(New RequestCancelSleepingMessage())
        StartManualMeasuring()
        Send(New RequestManualStartRecordingMessage())
        WaitUntil(Function() _states.Last() = YukonState.Measuring, "the manual exposure")
        Send(New RequestManualStopRecordingMessage())
        Send(New RequestStopRecordingMessage())
        Send(New RequestUpdateMeasurementProfileLibraryMessage())

        Assert.Equal(pendingBefore, PendingRequests(oldClient))
    End Sub

    ''' <summary>The requests a client keeps for its loop (a flag each), as names.</summary>
    Private Shared Function PendingRequests(client As Object) As String()
        Const Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim loopSequence = client.GetType().GetField("_loopSequence", Flags).GetValue(client)
        Dim body = loopSequence.GetType().GetField("_loopBody", Flags).GetValue(loopSequence)
        Return body.GetType().GetFields(Flags).Where(Function(f) f.FieldType Is GetType(Boolean) AndAlso f.Name.EndsWith("IsPending") AndAlso CBool(f.GetValue(body))).Select(Function(f) f.Name).ToArray()
    End Function

    <Fact>
    Public Sub ConnectionToAPortWhereNothingListensReportsTheErrorState()
        YukonPortScanner.Default.ScanNextFreePort()
        Open(ConnectionInterfaceType.USB, IPAddress.Loopback)

        WaitUntil(Function() _states.Any(AddressOf YukonStateChecker.IsErrorState), "an error state")
        Assert.DoesNotContain(YukonState.Connected, _states)
        Assert.Equal(ConnectionStatus.Offline, _connection.Last())
    End Sub

    ''' <summary>
    ''' The stand-in's descriptors report only the Multi sensor, so it alone is offered to trigger on.
    ''' </summary>
    <Fact>
    Public Sub OnlyTheConnectedSensorsAreOfferedAsTriggerSensors()
        StartUsbStandIn()

        Dim triggerSensor = _reportedSettings.First().Single(Function(s) s.Identifier Is ItemTypes.TriggerSensor)
        Assert.Equal(New Object() {Sensors.Multi}, triggerSensor.Cases.Select(Function(c) c.Data))
    End Sub

    <Fact>
    Public Sub ASettingsChangeReachesTheDeviceAndComesBack()
        StartUsbStandIn()
        Dim high = YukonSettingsFactory.StandardTriggerLevelValues("High")

        Send(New RequestSetSettingsMessage(ItemTypes.TriggerLevel, high))
        Send(New RequestGetSettingsMessage())

        WaitUntil(Function() _reportedSettings.Any(Function(x) x.Any(Function(s) s.Identifier Is ItemTypes.TriggerLevel AndAlso s.SelectedCase Is high)), "the trigger level read back")
    End Sub

    ''' <summary>
    ''' The manual settings dialog and the menu bar that applies it, as the locator builds them: the
    ''' connected device's trigger level is offered, and the one chosen reaches the device with the
    ''' manual mode.
    ''' </summary>
    <Fact>
    Public Sub TheManualSettingsDialogOffersTheDevicesTriggerLevelAndApplyReachesTheDevice()
        ' The connection panel's view model refreshes WPF commands as it is built, which Mono cannot
        ' load; both view models only listen to its property changes.
        Dim connection = DirectCast(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(YukonConnectionViewModel)), YukonConnectionViewModel)
        Dim menuBar As MenuBarViewModel = Nothing
        Dim manual As ManualSettingsViewModel = Nothing
        DeviceUiThread.Run(Sub()
                               menuBar = New MenuBarViewModel(New ConnectionTypeDefinitions(), New SettingsWrapper(New NativeSettings()), New FileSystem(), connection, New PostingDispatcher(), Messenger.Default, New ProcessStarter(), New Talbelia.Devices.TriggerSettingsConfigurationLoader(New FileSystem()), New Helpers.FileDialog.SaveFileDialogFactory(), New Helpers.FileDialog.OpenFileDialogFactory())
                               manual = New ManualSettingsViewModel(Messenger.Default, connection)
                           End Sub)
        Try
            StartUsbStandIn()
            Dim triggerLevel = Function() DirectCast(manual.TriggerSettings.Single(Function(x) x.GroupId.Identifier Is ItemTypes.TriggerLevel), ComboBoxSettingsEntry)
            WaitUntil(Function() triggerLevel().SelectedEntry.IsAvailable, "the device's trigger level in the manual settings")
            Dim high = triggerLevel().Entries.Single(Function(x) x.Value Is YukonSettingsFactory.StandardTriggerLevelValues("High"))

            DeviceUiThread.Run(Sub()
                                   triggerLevel().SelectedEntry = high
                                   manual.ApplyCommand.Execute(Nothing)
                               End Sub)
            WaitUntil(Function() _triggerModes.Contains(YukonTriggerMode.Manual), "the manual mode on the device")
            Send(New RequestGetSettingsMessage())

            WaitUntil(Function() _reportedSettings.Any(Function(x) x.Any(Function(s) s.Identifier Is ItemTypes.TriggerLevel AndAlso s.SelectedCase Is high.Value) AndAlso
                                                           x.Any(Function(s) s.Identifier Is ItemTypes.MeasurementMode AndAlso CStr(s.SelectedCase.Data) = "Manual")), "the trigger level and manual mode read back")
            ' The menu bar's WPF commands fail under Mono as they refresh; the settings handlers must not.
            Assert.DoesNotContain(DeviceUiThread.Errors, Function(x) x.ToString().Contains(NameOf(ManualSettingsViewModel)))
        Finally
            DeviceUiThread.Run(Sub()
                                   manual?.Cleanup()
                                   menuBar?.Cleanup()
                               End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub CancellingAPendingSleepReachesTheDevice()
        StartUsbStandIn(idlePollsUntilSleepPending:=10)
        WaitUntil(Function() _states.Contains(YukonState.SleepPending), "the pending sleep")

        Send(New RequestCancelSleepingMessage())

        ' The stand-in counts its idle polls from zero again, so the host is idle for a while.
        WaitUntil(Function() _states.Reverse().TakeWhile(Function(s) s <> YukonState.SleepPending).Count() >= 3, "the idle state after the cancel")
    End Sub

    ''' <summary>
    ''' The additional info view exports the selected measurement's raw data through RawDataExporter;
    ''' the reanalyze wizard sends the mode and the measurement's raw data file.
    ''' </summary>
    <Fact>
    Public Sub ARecordedMeasurementsRawDataExportsAndReanalyzesIntoANewMeasurement()
        StartUsbStandIn()
        Send(New RequestStartRecordingMessage())
        WaitUntil(Function() _recorded.Any(Function(m) m.MeasurementState = MeasurementState.Finished), "the recorded measurement")
        Send(New RequestStopRecordingMessage())
        Dim measurement = _recorded.Last()
        Dim rawFile = CStr(measurement.MeasurementItemCollection.Items(ItemTypes.RawDataFileName).Single().Result.Data)
        Dim exported = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".agRaw")
        Dim finished As New ConcurrentQueue(Of ReanalizingRawDataFinishedMessage)
        Messenger.Default.Register(Of ReanalizingRawDataFinishedMessage)(Me, Sub(m) finished.Enqueue(m))
        Dim exporter As New RawDataExporter()
        Try
            Send(New SelectedMeasurementChangedMessage(measurement))
            Assert.True(exporter.IsRawDataAvailable())
            exporter.ExportRawData(exported)
            Assert.Equal(IO.File.ReadAllBytes(rawFile), IO.File.ReadAllBytes(exported))

            Send(New RequestReanalizeRawDataMessage(New List(Of (Obdedex.MeasurementFramework.Types.ItemType, ValueBase)) From {
                (ItemTypes.MeasurementMode, YukonSettingsFactory.StandardMeasurementModeManualValue),
                (ItemTypes.RawReplayFile, New ValueOfString(rawFile))}))

            WaitUntil(Function() finished.Any(), "the reanalyzed measurement")
            Dim reanalyzed = finished.Single().Measurement
            Assert.Equal(MeasurementState.Finished, reanalyzed.MeasurementState)
            Assert.NotEqual(measurement.MeasurementItemCollection.Items(ItemTypes.NuggetRawId).First().Result.Data, reanalyzed.MeasurementItemCollection.Items(ItemTypes.NuggetRawId).First().Result.Data)
            Assert.Equal(CDbl(measurement.MeasurementItemCollection.Items(ItemTypes.Dose).First().Result.Data), CDbl(reanalyzed.MeasurementItemCollection.Items(ItemTypes.Dose).First().Result.Data), 9)
        Finally
            Messenger.Default.Unregister(exporter)
            IO.File.Delete(exported)
            IO.File.Delete(rawFile)
        End Try
    End Sub

    ''' <summary>
    ''' Over the API the recorder keeps preview waves; a full-resolution download replaces them in
    ''' the Model's measurement.
    ''' </summary>
    <Fact>
    Public Sub ApiRecordingAfterSkippedStabilizingReachesTheModelAndItsFullWaveReplacesThePreview()
        _server = New YukonTcpServer With {.ZeroStabilizingDuration = TimeSpan.FromSeconds(60)}
        _server.Start(47806)
        Dim model As New Model(New EmptyMeasurementDevice(), New FileSystem(), "", Messenger.Default, New PostingDispatcher())
        Try
            Send(New StartNewSessionMessage())
            WaitUntil(Function() model.CurrentSession IsNot Nothing, "the new session")
            Dim commandLine = DirectCast(GetType(ViewModelLocator).GetMethod("ParseCommandLineOptions", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).
                Invoke(Nothing, New Object() {New String() {"AccuGold.exe", "-i", "API", "-a", "127.0.0.1"}}), CommandLineOptions)
            Open(commandLine.ConnectionInterface, commandLine.IpAddress)
            WaitUntilConnected()

            Send(New RequestStartRecordingMessage())
            WaitUntil(Function() _states.Contains(YukonState.ZeroStabilizing), "zero stabilizing")
            Send(New RequestSkipStabilizationMessage())
            ' The Model takes it into its session; selecting it (Model.CurrentMeasurement) then asks
            ' WPF's CommandManager to requery, which fails under Mono (no PresentationCore), so the
            ' selection and NewMeasurementFinishedMessage that follows it cannot be seen here.
            Dim items = model.CurrentSession.Measurements.Items
            WaitUntil(Function() items.Any() AndAlso items.Last().MeasurementState = MeasurementState.Finished, "the finished measurement")
            Send(New RequestStopRecordingMessage())

            Dim measurement = items.Single()
            Assert.Equal(0.004, CDbl(measurement.MeasurementItemCollection.Items(ItemTypes.Dose).First().Result.Data), 6)
            Dim preview = DirectCast(measurement.MeasurementItemCollection.Items(ItemTypes.KVWave).Single().Result, ValueOfWave)
            Assert.Equal(100, preview.Data.Wave.Length)

            Dim id = CInt(measurement.MeasurementItemCollection.Items(ItemTypes.NuggetRawId).First().Result.Data)
            Send(New RequestFullResolutionWaveDownloadMessage(id))
            WaitUntil(Function() DirectCast(measurement.MeasurementItemCollection.Items(ItemTypes.KVWave).Single().Result, ValueOfWave).Data.Wave.Length = 1000, "the full wave")
        Finally
            Messenger.Default.Unregister(model)
        End Try
    End Sub

    ''' <summary>
    ''' The upload runs as the adapter runs it, on a thread of its own; that thread is made
    ''' DispatcherHelper's UI thread, since Mono's Dispatcher cannot post from a worker, while the
    ''' device's replies reach the adapter through the device UI thread as in the other tests.
    ''' </summary>
    <Fact>
    Public Sub TheProfileLibraryUploadTransfersBothFiles()
        Dim library = ViewModels.Helpers.ResourcesPathHelper.ProfileLibraryPath
        Dim libraryJson = IO.Path.Combine(ViewModels.Helpers.ResourcesPathHelper.YukonResourcesPath, "library.json")
        Dim keptLibrary = library & "_" & Guid.NewGuid().ToString("N")
        Dim keptJson = libraryJson & "_" & Guid.NewGuid().ToString("N")
        If IO.Directory.Exists(library) Then IO.Directory.Move(library, keptLibrary)
        If IO.File.Exists(libraryJson) Then IO.File.Move(libraryJson, keptJson)
        Try
            IO.Directory.CreateDirectory(library)
            IO.File.WriteAllText(IO.Path.Combine(library, "Mammo.xml"), "<Profile Name=""Mammo""/>")
            IO.File.WriteAllText(IO.Path.Combine(library, "Dental.xml"), New String("d"c, 2000))
            IO.File.WriteAllText(libraryJson, "{""Profiles"":[""Mammo"",""Dental""]}")
            StartUsbStandIn()
            Dim progress As New ConcurrentQueue(Of FileTransferStateChangedMessage)
            Messenger.Default.Register(Of FileTransferStateChangedMessage)(Me, Sub(m) progress.Enqueue(m))
            Dim settingsBefore = _reportedSettings.Count

            Const Flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            Dim adapter = GetType(YukonDeviceModel).GetField("_yukonFileTransferAdapter", Flags).GetValue(_model)
            Dim upload = GetType(YukonFileTransferAdapter).GetMethod("TransferLibraryProfileFilesAsync", Flags)
            Dim worker As New Thread(Sub()
                                         GalaSoft.MvvmLight.Threading.DispatcherHelper.Reset()
                                         GalaSoft.MvvmLight.Threading.DispatcherHelper.Initialize()
                                         Try
                                             upload.Invoke(adapter, Nothing)
                                         Catch ex As Reflection.TargetInvocationException
                                         End Try
                                     End Sub)
            worker.Start()
            Assert.True(worker.Join(30000))
            DeviceUiThread.TakeOverDispatcherHelper()

            Dim states = progress.Select(Function(m) m.TransferState).ToList()
            ' Every file went out, and both stages were finalized: the device checks the bytes at
            ' finalize, and a refused step aborts the transfer.
            Assert.DoesNotContain(Talbelia.AccuGold.ViewModel.My.Resources.ViewModelResources.FileTransferState_Aborted, states)
            Assert.Equal(Talbelia.AccuGold.ViewModel.My.Resources.ViewModelResources.FileTransferState_Done, states.Last())
            Assert.Equal(1.0, progress.Last().TransferProgress)
            WaitUntil(Function() _reportedSettings.Count > settingsBefore, "the settings read after the library update")
        Finally
            If IO.Directory.Exists(library) Then IO.Directory.Delete(library, True)
            If IO.File.Exists(libraryJson) Then IO.File.Delete(libraryJson)
            If IO.Directory.Exists(keptLibrary) Then IO.Directory.Move(keptLibrary, library)
            If IO.File.Exists(keptJson) Then IO.File.Move(keptJson, libraryJson)
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Messenger.Default.Unregister(Me)
        If _model IsNot Nothing Then
            Send(New RequestCloseDeviceConnectionMessage())
            _model.Dispose()
        End If
        _server?.Dispose()
    End Sub
End Class
