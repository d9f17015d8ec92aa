' Starts the WPF application. It sets up logging and crash reporting, then does one of two things:
' it hands its command line to an instance that is already running and shuts down, or it finishes
' startup. Finishing startup covers config checks, TLS settings, localization, usage tracking,
' telemetry and a Yukon TCP server on a free port. On exit the server is stopped and disposed, and
' tracking is stopped. Logging must come first because every later step writes to _logger.
Imports System.Reflection
Imports GalaSoft.MvvmLight.Threading
Imports Obdedex.BuildingBlocks.Telemetry
Imports Obdedex.BuildingBlocks.Telemetry.Sentry
Imports Obdedex.BuildingBlocks.Tracking
Imports Obdedex.BuildingBlocks.Tracking.Contract
Imports Obdedex.CrashReporter
Imports Obdedex.Globalization
Imports Obdedex.LogWrapper
Imports Obdedex.LogWrapper.LogWriterNLog
Imports Talbelia.AccuGold.UI.My.Resources
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.Devices.Yukon

Partial Public Class Application
    Inherits System.Windows.Application

    Private ReadOnly _instanceWatchdog As ApplicationInstanceWatchdog
    Private _logger As Logger
    Private _yukonTcpServer As YukonTcpServer
    Private _locator As ViewModelLocator

    ''' <summary>
    ''' The shared constructor runs before the instance constructor, so DispatcherHelper is bound to
    ''' the UI thread's dispatcher before anything else uses it.
    ''' </summary>
    Shared Sub New()
        DispatcherHelper.Initialize()
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="Application" /> class.
    ''' </summary>
    Public Sub New()
        _instanceWatchdog = New ApplicationInstanceWatchdog()

        InitLogging()
        InitCrashReporting()

        ' The duplicate-instance check comes after logging and crash reporting so the shutdown can
        ' be logged, and returning here skips all further setup, so no server is started.
        If _instanceWatchdog.IsOtherInstanceRunning Then
            ShutdownApplication()
            Return
        End If

        InitializeApplication()
    End Sub

    Private Sub ShutdownApplication()
        _instanceWatchdog.NotifyOtherInstance(Environment.GetCommandLineArgs())
        _logger.Log(LogLevel.Information, "Already running instance detected - shutting down...")
        Shutdown()
    End Sub

    Private Sub InitializeApplication()
        ' Only the instance that carries on starts listening, so later launches can pass it their
        ' arguments.
        _instanceWatchdog.StartListeningToOtherInstances()

        Helpers.ConfigFileChecker.AssureHealthyConfig()
        EnsureUsageOfLatestTlsEncryption()
        InitLocalization()
        InitUsageTracking()
        InitTelemetry()
        TryInitYukonServerOrThrow()

        DispatcherHelper.Initialize()
    End Sub

    Private Shared Sub EnsureUsageOfLatestTlsEncryption()
        ' Replaces the allowed protocol set with exactly TLS 1.1 and 1.2 for connections made
        ' through ServicePointManager.
        System.Net.ServicePointManager.SecurityProtocol = _
            Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12
    End Sub

    ''' <summary>
    ''' Reads the saved language code and applies the resulting culture to UI resources, window
    ''' culture and XAML binding language, so localized text and formatting agree.
    ''' </summary>
    Private Sub InitLocalization()
        Dim assembly = [GetType]().Assembly
        Dim nativeSettings As New NativeSettings
        Dim settings As New SettingsWrapper(nativeSettings)

        LocalizationSettings.Initialize(assembly, ViewResources.ResourceManager)
        LocalizationSettings.Current.SetUICulture(settings.SelectedLanguageCode)
        LocalizationSettings.SetApplicationWindowsCulture(LocalizationSettings.Current.CurrentCulture)
        LocalizationSettings.SetXamlBindingLanguage(LocalizationSettings.Current.CurrentCulture)
    End Sub

    Private Sub InitLogging()
        _logger = ApplicationStartLog.InitLogging(New LogWriterFactory)
    End Sub

    Private Sub InitCrashReporting()
        _logger.Trace("Enter")

        AutoCrashReporting.Init(Me)

        Dim conf = Crash.CrashConfiguration.GetStandardConfiguration
        conf.RecipientInformation.MailContent.Body = ApplicationResources.CrashReportEmailBody
        conf.RecipientInformation.MailContent.Name = ApplicationResources.CrashReportEmailName
        conf.RecipientInformation.MailContent.SupportAddress = ApplicationResources.CrashReportEmailSupportAddress
        ' Also reports unobserved task exceptions.
        conf.WatchUnhandledTaskExceptions = True

        Crash.CrashHandler.InitializeCrashHandler(Me, conf)
        Crash.CrashHandler.SetSettingsReference(My.Settings)
    End Sub

    Private Sub InitUsageTracking()
        _logger.Trace("Enter")

        Dim tr As New TrackRegulator
        tr.Current = New NullTracker
        TrackRegulator.CurrentTracker.StartTracking()
    End Sub

    Private Sub InitTelemetry()
        _logger.Trace("Enter")

        Telemetry.Init(New SentryTelemetry)

        ' On the first launch after an update, analytics are switched off before Start runs.
        If Telemetry.Current.IsFirstLaunchAfterUpdate() Then
            Telemetry.Current.SetAnalyticsLevel(TelemetryLevel.Off)
        End If

        _logger.Info($"Telemetry Service enabled: {Telemetry.Current.GetAnalyticsLevel()}")

        Telemetry.Current.Start(My.Settings.SentryDsn)

        ' Total memory is bytes divided by 1024 three times and rounded with F0 in invariant
        ' culture, e.g. 17,179,869,184 bytes gives 16 GB.
        Dim systemInfo As New Dictionary(Of String, String) From {
            {
                "Primary Screen Resolution (WxH)",
                    $"{System.Windows.Forms.SystemInformation.PrimaryMonitorSize.Width}x{System.Windows.Forms.SystemInformation.PrimaryMonitorSize.Height}"
            },
            {
                "Monitor Count",
                    $"{System.Windows.Forms.SystemInformation.MonitorCount}"
            },
            {
                "Total Memory (pysical)",
                    $"{(My.Computer.Info.TotalPhysicalMemory / 1024 / 1024 / 1024).ToString("F0", System.Globalization.CultureInfo.InvariantCulture)} GB"
            },
            {
                "CPU Logical Processor Count",
                    $"{Environment.ProcessorCount}"
            },
            {
                "Installed Culture",
                    $"{My.Computer.Info.InstalledUICulture.EnglishName}"
            },
            {
                "OS Type",
                    $"{My.Computer.Info.OSFullName}"
            }
        }

        Telemetry.Current.TrackEvent("App Start", systemInfo)
    End Sub

    ''' <summary>
    ''' Tries up to 10 times, 100 ms apart, with each try scanning for the next free port. After the
    ''' tenth YukonTcpServerException the exception is rethrown, so it escapes the Application
    ''' constructor and startup fails. Example: failures on tries 1 to 9 log a retry and sleep, and
    ''' the tenth throws.
    ''' </summary>
    Private Sub TryInitYukonServerOrThrow()
        Dim tryCount = 0

        _yukonTcpServer = New YukonTcpServer

        Do
            Try
                tryCount += 1
                InitYukonServer()
                Exit Sub
            Catch e As YukonTcpServerException
                _logger.Warn($"Failed to init Yukon Server on port {YukonPortScanner.Default.CurrentPort}")
                If tryCount >= 10 Then
                    _logger.Warn($"failed all retries ({tryCount}/{10})")
                    Throw
                Else
                    _logger.Info($"retrying... ({tryCount}/{10})")
                    Threading.Thread.Sleep(100)
                End If
            End Try
        Loop
    End Sub

    Private Sub InitYukonServer()
        ' A port is requested from the scanner on every attempt rather than reused from the last
        ' one.
        Dim port As Integer = YukonPortScanner.Default.ScanNextFreePort()
        _logger.Info("Init Yukon Server on port: " & port)
        _yukonTcpServer.Start(port)
    End Sub

    Private Sub ApplicationActivated(sender As Object, e As EventArgs) Handles Me.Activated
        _logger.Trace("Enter")
    End Sub

    Private Sub ApplicationExit(sender As Object, e As System.Windows.ExitEventArgs) Handles Me.[Exit]
        CleanupYukonServer()
        TrackRegulator.CurrentTracker.StopTracking()
        _logger.Info("Good Bye!")
    End Sub

    ''' <summary>
    ''' Clearing the field makes a repeated call do nothing and skips cleanup when the server was
    ''' never created.
    ''' </summary>
    Private Sub CleanupYukonServer()
        If _yukonTcpServer IsNot Nothing Then
            _yukonTcpServer.[Stop]()
            _yukonTcpServer.Dispose()
            _yukonTcpServer = Nothing
        End If
    End Sub

End Class
