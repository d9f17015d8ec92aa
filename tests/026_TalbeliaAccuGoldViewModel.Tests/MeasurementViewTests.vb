Imports System.IO
Imports System.IO.Abstractions
Imports System.Reflection
Imports System.Windows.Threading
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Device
Imports Obdedex.MeasurementFramework.Formats.Rendering.ROI
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.CommonTypes
Imports Talbelia.Devices.CommonTypes.Profiles
Imports Xunit

''' <summary>
''' The main and wave views are WPF-bound (commands, list boxes, behaviours); they hand the shown
''' measurement to the profile pair, the auto profile adjuster and the profile store, and the ROI to
''' the ROI calculator and, by message, to the Model. These are driven here as the views drive them.
''' The profile store's folder shares its parents with the journal workspace, hence the collection.
''' </summary>
<Collection("Journal workspace")>
Public Class MeasurementViewTests
    Implements IDisposable

    Private ReadOnly _vendorFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Helpers.ProfileSerializer.VendorName)
    Private ReadOnly _vendorFolderExisted As Boolean = Directory.Exists(_vendorFolder)
    Private ReadOnly _profilesFile As String = Helpers.ProfileSerializer.GetAppDataPath(MeasureProfileStore.MeasureProfilesFileName)
    Private ReadOnly _backup As String = _profilesFile & "." & Guid.NewGuid().ToString("N")

    Public Sub New()
        ' The store's file lies in the user's application data; an existing one is kept aside.
        If File.Exists(_profilesFile) Then File.Move(_profilesFile, _backup)
    End Sub

    Private Shared Function IonChamberMeasurement() As SingleMeasurement
        Dim measurement As New SingleMeasurement()
        Dim manipulator As New MeasurementManipulator(measurement)
        ' Ten samples 0.1 s apart; the peak (9) lies outside the ROI used below.
        manipulator.GetOrCreateItemWithValue(ItemTypes.DoseRateWave, Sensors.IonChamber, DeviceTypes.AccuGoldUsbDevice, New ValueOfWave(New WaveData(New Single() {0, 1, 2, 5, 3, 2, 1, 0, 0, 9}, 0.0, 0.1), 4, StandardUnits.GrayPerSecond))
        manipulator.GetOrCreateItemWithValue(ItemTypes.Dose, Sensors.IonChamber, DeviceTypes.AccuGoldUsbDevice, New ValueOfDouble(0.0025, 4, StandardUnits.Gray))
        manipulator.GetOrCreateItemWithValue(ItemTypes.Duration, Sensors.Digitizer, DeviceTypes.AccuGoldUsbDevice, New ValueOfDouble(1.0, 4, StandardUnits.Second))
        Return measurement
    End Function

    <Fact>
    Public Sub ShownMeasurementGivesTheTilesOfItsProfileAndACustomProfileKeepsItsLayout()
        Dim store As New MeasureProfileStore()
        Dim profiles = store.LoadAndMergeWithPredefined()
        Dim auto = profiles.OfType(Of AutoProfile)().Single()
        Dim adjuster = AutomaticProfileAdjusterFactory.Create(Of MeasureViewProfileMapper)(auto)
        Dim pair As New MeasurementDisplayProfilePair() With {.Profile = auto}
        Dim measurement = IonChamberMeasurement()
        Dim dose = measurement.MeasurementItemCollection.Items(ItemTypes.Dose).Single()

        pair.Measurement = measurement
        adjuster.AdjustProfileToMeasurement(measurement)

        Assert.Equal(auto.Items.Count, pair.ProfileMeasurementItems.Count)
        Assert.Contains(dose, pair.ProfileMeasurementItems)
        Assert.DoesNotContain(pair.ProfileMeasurementItems, Function(i) i.IdentifierTriple.SensorType.Equals(Sensors.Multi))

        ' Rows and columns of a custom profile, as the main view sets them, survive the store.
        Dim custom = profiles.OfType(Of CustomProfile)().First()
        pair.Profile = custom
        custom.Rows = 2
        custom.Columns = 3
        Assert.Equal(6, pair.ProfileMeasurementItems.Count)
        store.SaveProfiles(profiles)
        Dim reloaded = store.LoadAndMergeWithPredefined().OfType(Of CustomProfile)().Single(Function(p) p.Id = custom.Id)
        Assert.Equal({2, 3}, {reloaded.Rows, reloaded.Columns})
        Assert.Equal(custom.Items, reloaded.Items)
    End Sub

    <Fact>
    Public Sub RoiGivesItsValuesAndTheExtractedMeasurementJoinsTheSession()
        Dim parametrization = RoiValuesCalculator.RoiAlgorithmCalculatorBuilderStandardParametrization.Parametrization
        ' As the locator sets it at start.
        GetType(ViewModelLocator).GetMethod("ParameterizeRoiAlgorithm", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
        Dim source = IonChamberMeasurement()
        ' 80 kV pulses, zero outside the exposure.
        Call New MeasurementManipulator(source).GetOrCreateItemWithValue(ItemTypes.KVWave, Sensors.Multi, DeviceTypes.AccuGoldUsbDevice, New ValueOfWave(New WaveData(New Single() {0, 0, 0, 80000, 80000, 0, 0, 0, 0, 0}, 0.0, 0.1), 4, StandardUnits.Volt))
        Try
            Dim values = RoiValuesCalculator.Calculate(source.MeasurementItemCollection, 0.2, 0.5)

            Assert.Equal(3.0, CDbl(values.AverageItems.Items(ItemTypes.DoseRateWave).Single().Result.Data), 6)
            Assert.Equal(80000.0, CDbl(values.AverageItems.Items(ItemTypes.KVWave).Single().Result.Data), 6)
            Assert.Equal(5.0, CDbl(values.AlgorithmItems.Items(ItemTypes.DoseRateMax, Sensors.IonChamber).Single().Result.Data), 6)
            Assert.Equal(0.3, CDbl(values.Duration.Result.Data), 6)
        Finally
            RoiValuesCalculator.RoiAlgorithmCalculatorBuilderStandardParametrization.Parametrization = parametrization
            RoiValuesCalculator.IgnoreZeroForUnitsCache.IgnoreUnits.Clear()
        End Try

        Dim messenger As New Messenger()
        Dim model As New Model(New EmptyMeasurementDevice(), New FileSystem(), "", messenger, New InlineDispatcher())
        ' The measurement joins the session; selecting it then asks WPF's CommandManager to requery,
        ' and PresentationCore does not exist under Mono, so the selection (a WithEvents field) is
        ' set here as the setter sets it.
        Record.Exception(Sub() messenger.Send(New CurrentMeasurementRenewed(source)))
        Assert.Same(source, model.CurrentSession.Measurements.Items.Single())
        GetType(Model).GetProperty("_currentMeasurement", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(model, source)

        Record.Exception(Sub() messenger.Send(New ExtractMeasurementByStartAndEndTimeMessage(Tuple.Create(0.2, 0.5))))

        ' The extracted measurement is inserted right after its source.
        Assert.Equal(2, model.CurrentSession.Measurements.Items.Count)
        Assert.Same(source, model.CurrentSession.Measurements.Items(0))
        Dim extracted = model.CurrentSession.Measurements.Items(1)
        Dim wave = CType(extracted.MeasurementItemCollection.Items(ItemTypes.DoseRateWave).Single().Result, ValueOfWave).Data
        Assert.Equal(New Single() {2, 5, 3, 2}, wave.Wave)
        Assert.True(CType(extracted.MeasurementItemCollection.Items(StandardItemTypes.VirtualMeasurementFlag).Single().Result, ValueOfBoolean).Data)
    End Sub

    ''' <summary>
    ''' The wave view's full-resolution download is offered while the device is ready and no longer
    ''' once it disconnects.
    ''' </summary>
    <Fact>
    Public Sub WaveDownloadIsNoLongerOfferedOnceTheDeviceDisconnects()
        Dim download As New DownloadFullResolutionWaveViewModel(New SettingsWrapper(New NativeSettings()))
        Try
            Messenger.Default.Send(New Messages.YukonStateChangedMessage(YukonState.Ready))
            Assert.True(download.DownloadUICommandEnabled)

            Messenger.Default.Send(New Messages.YukonStateChangedMessage(YukonState.Disconnected))

            Assert.False(download.DownloadUICommandEnabled)
        Finally
            download.Cleanup()
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If File.Exists(_profilesFile) Then File.Delete(_profilesFile)
        If File.Exists(_backup) Then File.Move(_backup, _profilesFile)
        ' Folders the store made for this test are removed when nothing else is in them.
        Dim folder = Path.GetDirectoryName(_profilesFile)
        While Not _vendorFolderExisted AndAlso folder.StartsWith(_vendorFolder) AndAlso Directory.Exists(folder) AndAlso Not Directory.EnumerateFileSystemEntries(folder).Any()
            Directory.Delete(folder)
            folder = Path.GetDirectoryName(folder)
        End While
    End Sub
End Class
