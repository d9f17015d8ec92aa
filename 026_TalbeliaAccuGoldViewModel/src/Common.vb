' Builds and wires the application's view models, picks and connects the measurement device at
' startup, and reacts to connection switches, new app instances and startup links. The constructor
' runs a fixed sequence: analytics, process-wide runtime registrations, first-start flags, view
' model creation, a digitizer scan, command-line handling and finally message registration, so
' later steps can rely on fields set by earlier ones. SetDevice handles every device change: it
' disposes the old device and Yukon model, installs the new device in the shared Model and then
' marks the locator as initialized. Most view models are created once and exposed through
' read-only properties. The two wizard view models are built fresh on every get, and two others
' are created lazily.
Imports System.Net
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports Obdedex.BuildingBlocks.Serializator
Imports Obdedex.LogWrapper
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.YukonAdapters
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Yukon.YukonClient.Common

Partial Public Class ViewModelLocator
    Inherits GalaSoft.MvvmLight.ViewModelBase
    Implements IDisposable

    Public Const VendorName As String = "Talbelia"
    Public Const ApplicationName As String = "Accu-Gold"
    ''' <summary>
    ''' Shared logger, so the shared helper functions that replace undefined connection settings can
    ''' write to it too.
    ''' </summary>
    Private Shared ReadOnly _log As New Logger(GetType(ViewModelLocator).FullName)

    ''' <summary>
    ''' Parsed once at construction. Its startup command, session file name, connection settings and
    ''' IP address steer startup, and its startup command is read again when the first Connected
    ''' state arrives.
    ''' </summary>
    Private ReadOnly _commandLineOptions As CommandLineOptions
    Private ReadOnly _trialModeAdapterFactory As TrialModeAdapterFactory
    Private ReadOnly _trialModeAdapter As IAdaptTheTrialMode
    Private ReadOnly _settingsWrapper As SettingsWrapper
    Private ReadOnly _yukonPortScanner As IYukonPortScanner
    Private ReadOnly _agdmEnumerator As Talbelia.Devices.IDeviceEnumerator
    Private ReadOnly _audioPlayer As Helpers.Audio.IPlayMeasurementSounds
    Private ReadOnly _triggerSettingsConfigurationLoader As Talbelia.Devices.ILoadTriggerSettingsConfiguration
    Private ReadOnly _featureToggles As FeatureToggles
    Private ReadOnly _connectionTypes As ViewModels.Device.Connection.ConnectionTypeDefinitions
    Private ReadOnly _telemetry As Obdedex.BuildingBlocks.Telemetry.ITelemetry
    Private ReadOnly _profileLibraryImporter As IProfileLibraryImporter
    Private ReadOnly _fileSystem As System.IO.Abstractions.IFileSystem
    Private ReadOnly _dnsServiceResolver As IResolveDnsServices
    Private ReadOnly _measuringSettingsAdapter As MeasuringSettingsAdapter
    Private ReadOnly _journalAdapter As JournalAdapter
    ''' <summary>
    ''' True only between UpdateModels and the next CleanUpModels; the guarded getters throw while
    ''' it is False.
    ''' </summary>
    Private _isInitialized As Boolean
    Private _model As Model
    Private _yukonDeviceModel As YukonDeviceModel
    Private _windowCompanionManager As ExcelCompanionManager
    Private _excelCompanionAdapter As ExcelCompanionAdapter
    Private _klondikeAudioPlayer As ViewModels.Device.KlondikeMeasurementSoundPlayer
    Private _klondikeWifi As ViewModels.Device.KlondikeWifiViewModel
    Private _device As Obdedex.MeasurementFramework.Device.MeasurementDevice
    Private _usageStatisticsViewModel As UsageStatisticsViewModel
    Private _isDisposed As Boolean
    ''' <summary>
    ''' Set in DoEarlyFirstTimeStartInitialisation and never True together with
    ''' _isFirstStartupAfterUpdate, because the after-update check sits in the ElseIf branch.
    ''' </summary>
    Private _isFirstStartup As Boolean
    Private _isFirstStartupAfterUpdate As Boolean
    Private _localizationViewModel As ViewModels.LocalizationViewModel
    Private _measurementAnalytics As MeasurementAnalytics
    Private _yukonStateAnalytics As YukonStateAnalytics
    ''' <summary>
    ''' The interface last chosen from the command line or a switch message; OnMainViewLoadedMessage
    ''' requests opening the device connection only when it is USB.
    ''' </summary>
    Private _currentConnectionInterface As ConnectionInterfaceType
    ''' <summary>
    ''' Stays False unless auto quick start is enabled in settings, because
    ''' ScanForConnectedDigitizers only enumerates in that case. A False value blocks quick start
    ''' and lets the home menu show.
    ''' </summary>
    Private _isConnectedDigitizerAvailable As Boolean
    Private ReadOnly _mainWindowViewModel As ViewModels.MainWindowViewModel
    Private _deviceDashboardViewModel As ViewModels.AppMenu.DeviceDashboardViewModel
    Private _menuBarHelpViewModel As ViewModels.AppMenu.MenuBarHelpViewModel
    Private _manualSettingsViewModel As ViewModels.AppMenu.ManualSettingsViewModel
    Private _presetsViewModel As ViewModels.AppMenu.PresetsViewModel
    Private _profileFavoritesViewModel As ViewModels.AppMenu.ProfileFavoritesViewModel
    Private _settingsViewModel As ViewModels.AppMenu.SettingsViewModel
    Private _menuBarViewModel As ViewModels.AppMenu.MenuBarViewModel
    Private _commentsViewModel As ViewModels.Comment.CommentsViewModel
    Private _deviceBarViewModel As GalaSoft.MvvmLight.ViewModelBase
    Private _deviceSwitchViewModel As ViewModels.Device.Connection.DeviceSwitchViewModel
    Private _startMenuViewModel As StartMenuViewModel
    Private _profileFavoritesAdapter As ProfileFavoritesAdapter
    Private _profileFavoritesProvider As ProfileFavoritesProvider
    Private _journalViewModel As ViewModels.AppMenu.JournalViewModel
    Private _trialStatusViewModel As TrialStatusViewModel
    Private _yukonConnectionViewModel As ViewModels.Device.Connection.YukonConnectionViewModel
    Private _aboutViewModel As ViewModels.AppMenu.AboutViewModel
    Private _shareRawSessionViewModel As ViewModels.AppMenu.ShareRawSessionViewModel
    Private _touchLibraryUpdateDialogViewModel As TouchLibraryUpdateDialogViewModel
    Public ReadOnly Property MainWindowViewModel As ViewModels.MainWindowViewModel
        Get
            Return _mainWindowViewModel
        End Get
    End Property

    ''' <summary>
    ''' Builds a new wizard on every get around whatever device is current at that moment, so an
    ''' instance obtained earlier keeps the earlier device.
    ''' </summary>
    Public ReadOnly Property ActivationWizardViewModel As ViewModels.ActivationWizard.ActivationWizardViewModel
        Get
            Return New ViewModels.ActivationWizard.ActivationWizardViewModel(New ActivationModelAdapter(), New AGDMOfflineSerialReaderWrapper(New AGDMSerialReader(_device), MessengerInstance), _trialModeAdapter, MessengerInstance)
        End Get
    End Property

    ''' <summary>
    ''' New instance on each get, seeded with the measurement the main window shows at the time of
    ''' the call.
    ''' </summary>
    Public ReadOnly Property ReanalyzeWizardViewModel As ViewModels.ReanalyzeWizard.ReanalyzeWizardViewModel
        Get
            Return New ViewModels.ReanalyzeWizard.ReanalyzeWizardViewModel(MainWindowViewModel.MeasurementViewModel.Pair.Measurement, _settingsWrapper, MessengerInstance)
        End Get
    End Property

    Public Property DeviceBarViewModel As GalaSoft.MvvmLight.ViewModelBase
        Get
            Return _deviceBarViewModel
        End Get
        Private Set
            ' The outgoing view model is cleaned before it is replaced, which drops its messenger
            ' registrations. Assigning Nothing skips the refresh, so bindings are not notified in
            ' that case.
            If _deviceBarViewModel IsNot Nothing Then _deviceBarViewModel.Cleanup()

            _deviceBarViewModel = Value

            If _deviceBarViewModel IsNot Nothing Then RefreshDeviceViewModels()
        End Set
    End Property

    ''' <summary>
    ''' Nothing whenever the current device bar is not the USB variant, because TryCast returns
    ''' Nothing on a type mismatch.
    ''' </summary>
    Public ReadOnly Property UsbDeviceBarViewModel As ViewModels.Device.DeviceBarUsbViewModel
        Get
            Return TryCast(DeviceBarViewModel, ViewModels.Device.DeviceBarUsbViewModel)
        End Get
    End Property

    Public ReadOnly Property DeviceSwitchViewModel As ViewModels.Device.Connection.DeviceSwitchViewModel
        Get
            ThrowExIfNotInitialized()
            ' Created on first access and then reused. The guard above makes access before the
            ' first SetDevice throw, which is why HandleCommandLineArguments calls SetDevice
            ' before it touches this property.
            If _deviceSwitchViewModel Is Nothing Then _deviceSwitchViewModel = New ViewModels.Device.Connection.DeviceSwitchViewModel(_settingsWrapper, _featureToggles, _connectionTypes)
            Return _deviceSwitchViewModel
        End Get
    End Property

    Public ReadOnly Property CommentsViewModel As ViewModels.Comment.CommentsViewModel
        Get
            Return _commentsViewModel
        End Get
    End Property

    Public ReadOnly Property StartMenuViewModel As StartMenuViewModel
        Get
            Return _startMenuViewModel
        End Get
    End Property

    Public ReadOnly Property YukonConnectionViewModel As ViewModels.Device.Connection.YukonConnectionViewModel
        Get
            Return _yukonConnectionViewModel
        End Get
    End Property

    Public ReadOnly Property MenuBarViewModel As ViewModels.AppMenu.MenuBarViewModel
        Get
            Return _menuBarViewModel
        End Get
    End Property

    Public ReadOnly Property MenuBarHelpViewModel As ViewModels.AppMenu.MenuBarHelpViewModel
        Get
            Return _menuBarHelpViewModel
        End Get
    End Property

    Public ReadOnly Property PresetsViewModel As ViewModels.AppMenu.PresetsViewModel
        Get
            Return _presetsViewModel
        End Get
    End Property

    Public ReadOnly Property ProfileFavoritesViewModel As ViewModels.AppMenu.ProfileFavoritesViewModel
        Get
            Return _profileFavoritesViewModel
        End Get
    End Property

    Public ReadOnly Property ManualSettingsViewModel As ViewModels.AppMenu.ManualSettingsViewModel
        Get
            Return _manualSettingsViewModel
        End Get
    End Property

    Public ReadOnly Property DeviceDashboardViewModel As ViewModels.AppMenu.DeviceDashboardViewModel
        Get
            Return _deviceDashboardViewModel
        End Get
    End Property

    Public ReadOnly Property AboutViewModel As ViewModels.AppMenu.AboutViewModel
        Get
            ' Same guard as DeviceSwitchViewModel, even though the value itself already exists
            ' from InitializeViewModels.
            ThrowExIfNotInitialized()
            Return _aboutViewModel
        End Get
    End Property

    Public ReadOnly Property SettingsViewModel As ViewModels.AppMenu.SettingsViewModel
        Get
            Return _settingsViewModel
        End Get
    End Property

    Public ReadOnly Property UsageStatisticsViewModel As UsageStatisticsViewModel
        Get
            ' Created lazily, and unlike the guarded properties it does not need a device to be
            ' set.
            If _usageStatisticsViewModel Is Nothing Then _usageStatisticsViewModel = New UsageStatisticsViewModel()
            Return _usageStatisticsViewModel
        End Get
    End Property

    Public ReadOnly Property TrialStatusViewModel As TrialStatusViewModel
        Get
            Return _trialStatusViewModel
        End Get
    End Property

    Public ReadOnly Property ShareRawSessionViewModel As ViewModels.AppMenu.ShareRawSessionViewModel
        Get
            Return _shareRawSessionViewModel
        End Get
    End Property

    Public ReadOnly Property TouchLibraryUpdateDialogViewModel As TouchLibraryUpdateDialogViewModel
        Get
            Return _touchLibraryUpdateDialogViewModel
        End Get
    End Property

    Public ReadOnly Property Features As FeatureToggles
        Get
            Return _featureToggles
        End Get
    End Property

    Public ReadOnly Property WindowCompanionManager As ExcelCompanionManager
        Get
            Return _windowCompanionManager
        End Get
    End Property

    ''' <summary>
    ''' True only when nothing else will take over the first screen: no session file to load, no
    ''' toast showing, no digitizer found, Yukon resources present and no startup command. For
    ''' example, a launch with a session file name gives False and the menu stays closed.
    ''' </summary>
    Private ReadOnly Property ShouldShowHomeMenu As Boolean
        Get
            Return Not CanLoadSession AndAlso Not MainWindowViewModel.Toast.IsVisible AndAlso Not _isConnectedDigitizerAvailable AndAlso AreYukonResourcesComplete() AndAlso _
                String.IsNullOrEmpty(_commandLineOptions.StartupCommand)
        End Get
    End Property

    Private ReadOnly Property CanLoadSession As Boolean
        Get
            ' A non-empty name is enough; the file itself is not checked here.
            Return Not String.IsNullOrEmpty(_commandLineOptions.SessionFileName)
        End Get
    End Property

    Public ReadOnly Property JournalViewModel As ViewModels.AppMenu.JournalViewModel
        Get
            Return _journalViewModel
        End Get
    End Property

    ''' <summary>
    ''' Uses the default MVVM Light messenger, so every view model created here shares the
    ''' application-wide message bus.
    ''' </summary>
    Public Sub New()
        Me.New(GalaSoft.MvvmLight.Messaging.Messenger.Default)
    End Sub

    Public Sub New(messenger As GalaSoft.MvvmLight.Messaging.IMessenger)
        ' Builds the production dependencies, including options parsed from the current process's
        ' command line; the last constructor takes them all explicitly so they can be replaced.
        Me.New(
            ParseCommandLineOptions(Environment.GetCommandLineArgs()),
            New SettingsWrapper(New NativeSettings()),
            New Helpers.Audio.SoundPlayerFactory(Of Helpers.Audio.SoundPlayer)(),
            New Talbelia.Devices.TriggerSettingsConfigurationLoader(),
            Obdedex.BuildingBlocks.Telemetry.Telemetry.Current,
            messenger,
            YukonPortScanner.Default,
            New Talbelia.Devices.Digitizer.AccuGoldEnumerator(),
            New ProfileLibraryImporter(messenger),
            New System.IO.Abstractions.FileSystem(),
            New DnsServiceResolver()
        )
    End Sub

    Public Sub New(
                   commandLineOptions As CommandLineOptions,
                   settings As SettingsWrapper,
                   soundPlayerFactory As Helpers.Audio.SoundPlayerFactory,
                   triggerSettingsConfigurationLoader As Talbelia.Devices.ILoadTriggerSettingsConfiguration,
                   telemetry As Obdedex.BuildingBlocks.Telemetry.ITelemetry,
                   messenger As GalaSoft.MvvmLight.Messaging.IMessenger,
                   yukonPortScanner As IYukonPortScanner,
                   agdmEnumerator As Talbelia.Devices.IDeviceEnumerator,
                   profileLibraryImporter As IProfileLibraryImporter,
                   fileSystem As System.IO.Abstractions.IFileSystem,
                   dnsServiceResolver As IResolveDnsServices
                   )
        MyBase.New(messenger)
        _settingsWrapper = settings
        Dim journalIndex = New Talbelia.AccuGold.Journal.JournalIndex(Talbelia.AccuGold.Journal.JournalDefinitions.JournalDefaultWorkspace)
        _journalAdapter = New JournalAdapter(MessengerInstance, journalIndex, New Helpers.Session.SessionLoaderWrapper())
        _mainWindowViewModel = New ViewModels.MainWindowViewModel(_settingsWrapper, MessengerInstance)
        _audioPlayer = New Helpers.Audio.MeasurementSoundPlayer(soundPlayerFactory)
        _commandLineOptions = commandLineOptions
        _trialModeAdapterFactory = New TrialModeAdapterFactory(MessengerInstance, _settingsWrapper)
        ' The adapter is created once and handed to every activation wizard; the factory is kept
        ' only so it can be disposed.
        _trialModeAdapter = _trialModeAdapterFactory.Create()
        _triggerSettingsConfigurationLoader = triggerSettingsConfigurationLoader
        _featureToggles = New FeatureToggles(New RegistryWrapper())
        _connectionTypes = New ViewModels.Device.Connection.ConnectionTypeDefinitions()
        _telemetry = telemetry
        _yukonPortScanner = yukonPortScanner
        _agdmEnumerator = agdmEnumerator
        _profileLibraryImporter = profileLibraryImporter
        _fileSystem = fileSystem
        _dnsServiceResolver = dnsServiceResolver
        ' The measuring settings index reads the settings profiles directory through the injected
        ' file system.
        _measuringSettingsAdapter = New MeasuringSettingsAdapter(MessengerInstance, New Talbelia.AccuGold.MeasuringSettings.MeasuringSettingsIndex(Talbelia.AccuGold.MeasuringSettings.MeasuringSettingsIndex.SettingsProfilesDirectory, fileSystem))

        ' InitializeRunTimeMode runs only outside design mode, and it initializes the dispatcher
        ' helper used later by UpdateModels and InitializeYukonDevice.
        InitializeAnalytics()
        If Not IsInDesignMode Then InitializeRunTimeMode()
        ' The first-start flags must be set before HandleCommandLineArguments, because its quick
        ' start rules and OnMainViewLoadedMessage read them.
        DoEarlyFirstTimeStartInitialisation()
        ' The view models must exist before HandleCommandLineArguments, which sets selections on
        ' the menu bar and device switch view models.
        InitializeViewModels()
        ' The scan result feeds both the quick start rules and ShouldShowHomeMenu.
        ScanForConnectedDigitizers()
        HandleCommandLineArguments()
        ' Message handlers are registered last, so none of them can run against a half-built
        ' locator.
        InitMessaging()
    End Sub

    ''' <summary>
    ''' Process-wide static registrations: dispatcher, format definitions, ROI parameters and
    ''' serializer name mappings.
    ''' </summary>
    Private Shared Sub InitializeRunTimeMode()
        GalaSoft.MvvmLight.Threading.DispatcherHelper.Initialize()
        AppendDeviceFormats()
        ParameterizeRoiAlgorithm()
        InitializeSessionSerializator()
    End Sub

    Private Sub DoEarlyFirstTimeStartInitialisation()
        ' The stored flag is cleared at once, so only this launch counts as the first startup. On
        ' that launch average voltage also becomes the preferred voltage type.
        If _settingsWrapper.IsFirstStartup Then
            _isFirstStartup = True
            _settingsWrapper.IsFirstStartup = False
            _settingsWrapper.PreferredVoltageType = VoltageType.AverageVoltage
        ElseIf _telemetry.IsFirstLaunchAfterUpdate() Then
            _isFirstStartupAfterUpdate = True
        End If
    End Sub

    Private Sub InitializeViewModels()
        _commentsViewModel = New ViewModels.Comment.CommentsViewModel()
        _windowCompanionManager = New ExcelCompanionManager()
        _excelCompanionAdapter = New ExcelCompanionAdapter(_settingsWrapper)
        _localizationViewModel = New ViewModels.LocalizationViewModel(Obdedex.Globalization.LocalizationSettings.Current, _settingsWrapper)
        _yukonConnectionViewModel = New ViewModels.Device.Connection.YukonConnectionViewModel(_connectionTypes, MessengerInstance)
        _profileFavoritesAdapter = New ProfileFavoritesAdapter(_settingsWrapper)
        _profileFavoritesProvider = New ProfileFavoritesProvider(_profileFavoritesAdapter)
        ' The menu bar, presets, profile favorites and manual settings view models all receive the
        ' same Yukon connection view model instance.
        _menuBarViewModel = New ViewModels.AppMenu.MenuBarViewModel(_connectionTypes, _settingsWrapper, _fileSystem, _yukonConnectionViewModel, New DispatcherHelper(), MessengerInstance, New ProcessStarter(), _triggerSettingsConfigurationLoader, New Helpers.FileDialog.SaveFileDialogFactory(), New Helpers.FileDialog.OpenFileDialogFactory())
        ' The start menu takes the menu bar instance, so the menu bar must be created first.
        _startMenuViewModel = New StartMenuViewModel(MessengerInstance, _menuBarViewModel)
        _presetsViewModel = New ViewModels.AppMenu.PresetsViewModel(MessengerInstance, _connectionTypes, _settingsWrapper, _yukonConnectionViewModel, _profileFavoritesAdapter)
        _profileFavoritesViewModel = New ViewModels.AppMenu.ProfileFavoritesViewModel(MessengerInstance, _profileFavoritesProvider, _yukonConnectionViewModel)
        _settingsViewModel = New ViewModels.AppMenu.SettingsViewModel(MessengerInstance, _settingsWrapper, _profileLibraryImporter)
        _menuBarHelpViewModel = New ViewModels.AppMenu.MenuBarHelpViewModel(MessengerInstance)
        _manualSettingsViewModel = New ViewModels.AppMenu.ManualSettingsViewModel(MessengerInstance, _yukonConnectionViewModel)
        _deviceDashboardViewModel = New ViewModels.AppMenu.DeviceDashboardViewModel(MessengerInstance)
        _journalViewModel = New ViewModels.AppMenu.JournalViewModel(MessengerInstance, _fileSystem)
        _trialStatusViewModel = New TrialStatusViewModel(MessengerInstance)
        _aboutViewModel = New ViewModels.AppMenu.AboutViewModel(New ProcessStarter(), MessengerInstance)
        _shareRawSessionViewModel = New ViewModels.AppMenu.ShareRawSessionViewModel(MessengerInstance, New ProcessStarter(), New Helpers.FileDialog.SaveFileDialogFactory(), _fileSystem)
        _touchLibraryUpdateDialogViewModel = New TouchLibraryUpdateDialogViewModel(MessengerInstance)
    End Sub

    Private Sub ScanForConnectedDigitizers()
        If _settingsWrapper.IsAutoQuickStartEnabled Then
            ' A single enumerated device is enough to make this True; with auto quick start off,
            ' the enumerator is not called at all.
            _isConnectedDigitizerAvailable = _agdmEnumerator.GetDeviceList().Count > 0
        End If
    End Sub

    Private Sub InitializeAnalytics()
        _measurementAnalytics = New MeasurementAnalytics(Obdedex.BuildingBlocks.Telemetry.Telemetry.Current, MessengerInstance)
        _yukonStateAnalytics = New YukonStateAnalytics(Obdedex.BuildingBlocks.Telemetry.Telemetry.Current, MessengerInstance)
    End Sub

    Private Shared Sub AppendDeviceFormats()
        Talbelia.Devices.CommonTypes.FormatDefinitions.AppendCommonFormats()
        Talbelia.Devices.CommonTypes.FormatDefinitions.AppendCommonUnitConversionFormats()
        Talbelia.Devices.CommonTypes.FormatDefinitions.AppendWaveFormats()
        Talbelia.Devices.CommonTypes.FormatDefinitions.AppendExportFormats()
        Talbelia.Devices.CommonTypes.FormatDefinitions.AppendListFormats()
    End Sub

    Private Shared Sub ParameterizeRoiAlgorithm()
        ' Installs the measurement creator configuration as the standard ROI parametrization for
        ' all later calculations.
        Obdedex.MeasurementFramework.Formats.Rendering.ROI.RoiValuesCalculator.RoiAlgorithmCalculatorBuilderStandardParametrization.Parametrization = New Talbelia.Devices.CommonTypes.MeasurementCreatorConfiguration()
        ' kV and mA waves are zero outside the exposure; a region's mean leaves those zeros out.
        Dim ignoredUnits = Obdedex.MeasurementFramework.Formats.Rendering.ROI.RoiValuesCalculator.IgnoreZeroForUnitsCache.IgnoreUnits
        For Each unit In {Obdedex.MeasurementFramework.Units.StandardUnits.Volt, Obdedex.MeasurementFramework.Units.StandardUnits.Ampere}
            ' The Contains check keeps each unit in the shared cache only once, even if this runs
            ' more than once.
            If Not ignoredUnits.Contains(unit) Then ignoredUnits.Add(unit)
        Next
    End Sub

    Private Shared Sub InitializeSessionSerializator()
        ' Registers the assembly that holds the preview wave type with the serializer's contract
        ' resolver.
        ContractResolver.AddAssembly(GetType(NuggetPreviewWave).Assembly)
        ' Each pair maps a name that may appear in stored session data onto the name to resolve
        ' instead. The two type lines map full type names straight onto the current preview wave
        ' type.
        ContractResolver.AddChangedAssemblyName("AGDevice", "Talbelia.Devices.AGDevice")
        ContractResolver.AddChangedAssemblyName("Talbelia.Devices.AccuGold.Nugget", "Talbelia.Astatine.Klondike")
        ContractResolver.AddChangedAssemblyName("Talbelia.Astatine.Klondike", "Talbelia.Astatine.Yukon")
        ContractResolver.AddChangedTypeNamespace("Talbelia.Devices.AccuGold.Nugget.NuggetPreviewWave", GetType(NuggetPreviewWave).FullName)
        ContractResolver.AddChangedTypeNamespace("Talbelia.Astatine.Klondike.NuggetPreviewWave", GetType(NuggetPreviewWave).FullName)
    End Sub

    Private Shared Function ParseCommandLineOptions(options As String()) As CommandLineOptions
        ' If parsing fails, the defaults are returned, because WithParsed only calls back on
        ' success. The parser is disposed right after.
        Dim result = New CommandLineOptions()
        Using parser = New CommandLine.Parser()
            CommandLine.ParserResultExtensions.WithParsed(parser.ParseArguments(Of CommandLineOptions)(options), Sub(parsed) result = parsed)
        End Using
        Return result
    End Function

    Private Sub HandleCommandLineArguments()
        Dim connection = _commandLineOptions.ConnectionStack
        Dim interfaceType = _commandLineOptions.ConnectionInterface
        ' Undefined values fall back to USB and preset mode, so the combination lookup later in
        ' this method always receives defined values.
        interfaceType = HandleUnsupportedConnectionInterface(interfaceType)
        connection = HandleUnsupportedConnectionStack(connection)
        _currentConnectionInterface = interfaceType
        ' An empty device is installed first; this sets the initialized flag that
        ' DeviceSwitchViewModel needs further down.
        SetDevice(New Obdedex.MeasurementFramework.Device.EmptyMeasurementDevice())
        _log.Info(String.Format("Starting with connection {0} - {1}", interfaceType, connection))
        ' A Wifi access point triggers discovery. Every other interface gets loopback, and for API
        ' that value is then replaced by the command-line IP address.
        Dim ip As IPAddress = DetermineYukonDeviceIp(interfaceType)
        If interfaceType = ConnectionInterfaceType.API Then
            ip = _commandLineOptions.IpAddress
        End If
        ' The rules are lambdas, so they are evaluated when the decider is asked, not here, and
        ' quick start needs all of them. Worked case: a first start after an update with an
        ' analytics level below Moderate makes the third rule False, so the device does not quick
        ' start and OnMainViewLoadedMessage shows the usage statistics dialog instead.
        Dim quickStartDecider = New AutoQuickStartDecider(New List(Of Func(Of Boolean))() From {
            Function() Not CanLoadSession,
            Function() Not _isFirstStartup,
            Function() Not _isFirstStartupAfterUpdate OrElse Not (_telemetry.GetAnalyticsLevel() < Obdedex.BuildingBlocks.Telemetry.AnalyticsLevel.Moderate),
            Function() Not MainWindowViewModel.Toast.IsVisible,
            Function() _isConnectedDigitizerAvailable,
            Function() String.IsNullOrEmpty(_commandLineOptions.StartupCommand)
        }.AsReadOnly())
        InitializeYukonDevice(interfaceType, connection, ip, quickStartDecider)
        ' Turns the interface and stack pair into a connection definition, so the device switch
        ' and the menu bar show the combination actually used.
        Dim connectionType = _connectionTypes.GetConnectionByInterfaceAndStackCombination(interfaceType, connection)
        DeviceSwitchViewModel.SelectedDeviceConnection = connectionType
        MenuBarViewModel.SelectedConnectionInterface = connectionType.ConnectionInterface
    End Sub

    ''' <summary>
    ''' Only Undefined is replaced; all other values pass through unchanged, as in the stack helper
    ''' below.
    ''' </summary>
    Private Shared Function HandleUnsupportedConnectionInterface(connectionInterface As ConnectionInterfaceType) As ConnectionInterfaceType
        If connectionInterface = ConnectionInterfaceType.Undefined Then
            _log.Warn("Undefined connection interface - switching to USB instead.")
            connectionInterface = ConnectionInterfaceType.USB
        End If
        Return connectionInterface
    End Function

    Private Shared Function HandleUnsupportedConnectionStack(connectionStack As ConnectionMeasurementStack) As ConnectionMeasurementStack
        If connectionStack = ConnectionMeasurementStack.Undefined Then
            _log.Warn("Undefined measurement stack - switching to profile mode instead.")
            connectionStack = ConnectionMeasurementStack.PresetMode
        End If
        Return connectionStack
    End Function

    Private Sub InitMessaging()
        ' All three handlers are registered for this instance; OnMainViewLoadedMessage drives the
        ' rest of startup once the main view has rendered.
        MessengerInstance.Register(Of MainViewModelRenderedMessage)(Me, AddressOf OnMainViewLoadedMessage)
        MessengerInstance.Register(Of SwitchConnectionTypeMessage)(Me, AddressOf OnSwitchConnectionTypeMessage)
        MessengerInstance.Register(Of NewAppInstanceDetectedMessage)(Me, AddressOf OnNewAppInstanceDetectedMessage)
    End Sub

    Private Function AreYukonResourcesComplete() As Boolean
        Try
            ' Both directories must hold at least one file and library.json must exist in the
            ' resources folder, otherwise the result is False. A missing directory or file also
            ' ends in False through the catch blocks instead of an exception.
            Dim manualProfilesFound = _fileSystem.Directory.EnumerateFiles(ViewModels.Helpers.ResourcesPathHelper.ManualProfilePath).Any()
            Dim libraryProfilesFound = _fileSystem.Directory.EnumerateFiles(ViewModels.Helpers.ResourcesPathHelper.ProfileLibraryPath).Any()
            Dim libraryDatabaseFound = _fileSystem.File.Exists(System.IO.Path.Combine(ViewModels.Helpers.ResourcesPathHelper.YukonResourcesPath, "library.json"))

            Return manualProfilesFound AndAlso libraryProfilesFound AndAlso libraryDatabaseFound
        Catch notFoundException As System.IO.DirectoryNotFoundException
            Return False
        Catch fileNotFoundException As System.IO.FileNotFoundException
            Return False
        End Try
    End Function

    Private Sub OnSwitchConnectionTypeMessage(msg As SwitchConnectionTypeMessage)
        _log.Info("Enter")
        ' Only the log line depends on a change; the device is rebuilt even when the same
        ' interface is chosen again.
        If _currentConnectionInterface <> msg.ConnectionInterface Then
            _log.Info(String.Format("Switching connection to {0}", msg.ConnectionInterface))
        End If

        _currentConnectionInterface = msg.ConnectionInterface
        ' The empty device comes first, so the old device and Yukon model are disposed before the
        ' new model is created.
        SetDevice(New Obdedex.MeasurementFramework.Device.EmptyMeasurementDevice())

        Dim ip As IPAddress = DetermineYukonDeviceIp(msg.ConnectionInterface)
        ' Uses AutoQuickStartDecider.GetFailing() instead of the startup rule set, so a switch
        ' does not go through the command-line quick start rules.
        InitializeYukonDevice(msg.ConnectionInterface, msg.ConnectionStack, ip, AutoQuickStartDecider.GetFailing())
    End Sub

    Private Function DetermineYukonDeviceIp(connection As ConnectionInterfaceType) As IPAddress
        If connection = ConnectionInterfaceType.WifiAccessPoint Then
            Return GetYukonWifiIp()
        Else
            ' Non-Wifi connections reach the device over loopback; HandleCommandLineArguments
            ' replaces this value for API.
            Return IPAddress.Loopback
        End If
    End Function

    ''' <summary>
    ''' Tries three sources in order: an mDNS scan, then DNS resolution of the fixed host name, then
    ''' the fallback address from settings. The first result that is not Nothing wins.
    ''' </summary>
    Private Function GetYukonWifiIp() As IPAddress
        Dim mdnsIp = ScanForYukonDevice()
        If mdnsIp IsNot Nothing Then
            _log.Info(String.Format("Found Yukon device via mDNS scan: {0}", mdnsIp))
            Return mdnsIp
        End If

        Dim hostIp = GetIpByHost("AccuGold-T3")
        If hostIp IsNot Nothing Then
            _log.Info(String.Format("Found Yukon device via Host resolve scan: {0}", hostIp))
            Return hostIp
        End If

        _log.Info("No device found. Using standard ip")
        ' IPAddress.Parse throws FormatException if the stored setting is not a valid address.
        Return System.Net.IPAddress.Parse(My.Settings.YukonWifiFallbackAddress)
    End Function

    Private Function ScanForYukonDevice() As IPAddress
        Dim deviceScanner = New YukonDeviceScanner(_dnsServiceResolver)
        ' Blocks the calling thread until the scan completes; ElementAtOrDefault(0) gives Nothing
        ' when no address was found.
        Dim addresses = deviceScanner.ScanAsync().GetAwaiter().GetResult()
        Return addresses.ElementAtOrDefault(0)
    End Function

    Private Function GetIpByHost(hostName As String) As IPAddress
        Try
            ' Any resolution error is caught and treated like a missing address, and an empty
            ' address list also gives Nothing, so the caller falls through to the settings
            ' fallback.
            Dim addresses = Dns.GetHostEntry(hostName).AddressList
            Return addresses.FirstOrDefault()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Sub OnMainViewLoadedMessage(msg As MainViewModelRenderedMessage)
        _log.Trace("Enter")

        ' The home menu check runs first and uses the state at the moment the main view rendered.
        If ShouldShowHomeMenu Then
            MessengerInstance.Send(New ShowMenuMessage())
        End If

        ' On the first startup companion mode is forced off, so the companion-mode check below
        ' never fires on that launch.
        If _isFirstStartup Then
            _settingsWrapper.IsInCompanionMode = False
        ElseIf _isFirstStartupAfterUpdate Then
            ' The usage statistics dialog appears only after an update and only below Moderate;
            ' the same condition blocks quick start in HandleCommandLineArguments.
            If (_telemetry.GetAnalyticsLevel() < Obdedex.BuildingBlocks.Telemetry.AnalyticsLevel.Moderate) Then
                MessengerInstance.Send(New ShowUsageStatisticsDialogMessage())
            End If
        End If

        MessengerInstance.Send(New CheckAppVersionUpdateMessage())

        If _settingsWrapper.IsInCompanionMode Then
            MessengerInstance.Send(New Messages.Navigation.EnterWindowCompanionModeOnAppStartMessage())
        End If

        ' Only USB asks for the device connection to be opened here.
        If _currentConnectionInterface = ConnectionInterfaceType.USB Then
            MessengerInstance.Send(New RequestOpenDeviceConnectionMessage())
        End If

        ' Resources are checked again here, so an incomplete installation is reported even when
        ' the home menu was held back for another reason.
        If Not AreYukonResourcesComplete() Then
            MessengerInstance.Send(New InstallationErrorDetectedMessage())
        End If
        ' The command does not run now; it waits until Yukon reports Connected.
        HandleStartupCommandWhenConnected(_commandLineOptions.StartupCommand)
    End Sub

    Private Sub OnNewAppInstanceDetectedMessage(msg As NewAppInstanceDetectedMessage)
        ' Arguments from a second instance go through the same parser, so defaults result if they
        ' fail to parse.
        Dim newInstanceOptions = ParseCommandLineOptions(msg.StartupArguments)
        ' Both steps are queued to the UI thread in this order. Blank file names and empty
        ' commands are ignored by the called methods, so either step may do nothing. Unlike at
        ' startup, the command runs without waiting for a connection.
        GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                                               Me.OpenSession(newInstanceOptions.SessionFileName)
                                                                           End Sub)
        GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                                               Me.HandleStartupCommand(newInstanceOptions.StartupCommand)
                                                                           End Sub)
    End Sub

    Private Sub OpenSession(fileName As String)
        ' Whitespace-only names are ignored as well as empty ones.
        If Not String.IsNullOrWhiteSpace(fileName) Then
            MessengerInstance.Send(New Messages.Session.OpenSessionFromFileMessage(fileName))
            MessengerInstance.Send(New Messages.Navigation.CloseMenuMessage())
        End If
    End Sub

    Private Sub HandleStartupCommandWhenConnected(command As String)
        If Not String.IsNullOrEmpty(command) Then
            ' The handler runs the command on the first Connected state only and then removes
            ' every YukonStateChangedMessage registration of this instance; other states leave it
            ' registered. It reads the command from the options again, which at the only call site
            ' is the same value as the argument.
            MessengerInstance.Register(Of YukonStateChangedMessage)(Me, Sub(m)
                                                                            If m.Content = YukonState.Connected Then
                                                                                HandleStartupCommand(_commandLineOptions.StartupCommand)
                                                                                MessengerInstance.Unregister(Of YukonStateChangedMessage)(Me)
                                                                            End If
                                                                        End Sub)
        End If
    End Sub

    Private Sub HandleStartupCommand(command As String)
        If Not String.IsNullOrEmpty(command) Then
            Try
                ' Link kinds other than the four checked below are accepted silently and do
                ' nothing.
                Dim parsedUri = AppUri.AppUriFactory.Create(command)

                If TypeOf parsedUri Is AppUri.ViewProfileSettingsUri Then
                    MessengerInstance.Send(New ReloadProfileLibraryMessage())
                    ' The three messages are sent in this order: reload the library, select the
                    ' profile by the link's profile id, then open the library view.
                    MessengerInstance.Send(New ViewProfileInProfileLibraryMessage(CStr(parsedUri.QueryParameters(ItemTypes.LibraryProfileId).Data)))
                    MessengerInstance.Send(New Messages.Navigation.ShowProfileLibraryMessage())
                ElseIf TypeOf parsedUri Is AppUri.ViewManualSettingsUri Then
                    ' Every query parameter becomes a key and value pair passed to the manual
                    ' settings view.
                    Dim settings = parsedUri.QueryParameters.Select(Function(kvp) (kvp.Key, kvp.Value)).ToList()
                    MessengerInstance.Send(New ViewSettingsInManualSettingsMessage(settings))
                    MessengerInstance.Send(New Messages.Navigation.ShowManualSettingsMessage(True))
                ElseIf TypeOf parsedUri Is AppUri.ApplyProfileSettingsUri Then
                    MessengerInstance.Send(New SetLibraryPresetAndStartMeasuringMessage(CType(parsedUri.QueryParameters(ItemTypes.LibraryProfileId).Data, String)))
                ElseIf TypeOf parsedUri Is AppUri.ApplyManualSettingsUri Then
                    Dim settings = parsedUri.QueryParameters.Select(Function(kvp) (kvp.Key, kvp.Value)).ToList()
                    ' The standard manual measurement mode is added to the link's settings before
                    ' measuring is requested.
                    settings.Add((ItemTypes.MeasurementMode, YukonSettingsFactory.StandardMeasurementModeManualValue))
                    MessengerInstance.Send(New SetManualSettingsAndStartMeasuringMessage(settings))
                End If
            Catch ex As Exception
                MessengerInstance.Send(New Messages.ShowToastMessage(
                    New Toast.ToastFail("Invalid Link",
                                        "AG3 was openend with an invalid link. Please generate valid link and try again!",
                                        Toast.ToastClosingMode.WithUserConfirmation())))
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The order matters. CleanUpModels clears the initialized flag and disposes the previous
    ''' device, InitForNewDevice installs the new one, and UpdateModels sets the flag again and
    ''' notifies bindings.
    ''' </summary>
    Public Sub SetDevice(newDevice As Obdedex.MeasurementFramework.Device.MeasurementDevice)
        CleanUpModels()
        InitForNewDevice(newDevice)
        UpdateModels()
    End Sub

    Protected Function GetDevice() As Obdedex.MeasurementFramework.Device.MeasurementDevice
        ThrowExIfNotInitialized()
        Return _device
    End Function

    ''' <summary>
    ''' Throws NotInitializedException before the first SetDevice, and also between CleanUpModels
    ''' and UpdateModels inside SetDevice.
    ''' </summary>
    Private Sub ThrowExIfNotInitialized()
        If Not _isInitialized Then
            Throw New NotInitializedException("Please set the device before requesting a property.")
        End If
    End Sub

    Private Sub InitForNewDevice(value As Obdedex.MeasurementFramework.Device.MeasurementDevice)
        _log.Trace("Enter")
        _device = value

        ' The Model is built once, with the session file name from the command line; later devices
        ' go to the same model through SetNewDevice.
        If _model Is Nothing Then
            _model = New Model(_device, New System.IO.Abstractions.FileSystem(), _commandLineOptions.SessionFileName)
        Else
            _model.SetNewDevice(_device)
        End If
    End Sub

    Private Sub CleanUpModels()
        _log.Trace("Enter")
        _isInitialized = False
        ' The field is cleared directly rather than through the DeviceBarViewModel setter, so no
        ' property change is raised here; the next assignment of a bar raises it.
        If _deviceBarViewModel IsNot Nothing Then
            _deviceBarViewModel.Cleanup()
            _deviceBarViewModel = Nothing
        End If
        If _device IsNot Nothing Then
            _device.Dispose()
            _device = Nothing
        End If

        If _yukonDeviceModel IsNot Nothing Then
            _yukonDeviceModel.Dispose()
            _yukonDeviceModel = Nothing
        End If
        ' The Klondike helpers are only dropped, not disposed; InitializeYukonDevice creates new
        ' ones.
        _klondikeAudioPlayer = Nothing
        _klondikeWifi = Nothing
        GC.Collect()
    End Sub

    Private Sub UpdateModels()
        _log.Trace("Enter")
        ' The flag is set before the notifications are queued, so bindings that read guarded
        ' properties in response do not throw.
        _isInitialized = True
        GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub()
                                                                               RaisePropertyChanged("MainWindowViewModel")
                                                                               RaisePropertyChanged("CommentsViewModel")
                                                                               RaisePropertyChanged("StartMenuViewModel")
                                                                           End Sub)
    End Sub

    Private Sub RefreshDeviceViewModels()
        _log.Trace("Enter")
        RaisePropertyChanged("DeviceBarViewModel")
        ' Both notifications are raised because UsbDeviceBarViewModel is derived from
        ' DeviceBarViewModel.
        RaisePropertyChanged("UsbDeviceBarViewModel")
        ' This reads the guarded DeviceSwitchViewModel getter. The bar is assigned in
        ' InitializeYukonDevice, which its callers run after SetDevice, so the flag is already
        ' True.
        DeviceSwitchViewModel.CanSwitchConnection = True
    End Sub

    ''' <summary>
    ''' Managed resources are released only once and only on a call from Dispose(); CleanUpModels
    ''' also disposes the current device and the Yukon model.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _isDisposed Then
            If disposing Then
                CleanUpModels()
                If _audioPlayer IsNot Nothing Then _audioPlayer.Dispose()
                If _trialModeAdapterFactory IsNot Nothing Then _trialModeAdapterFactory.Dispose()
                _mainWindowViewModel.Dispose()
            End If
        End If
        ' The object is marked disposed even when disposing is False.
        _isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
