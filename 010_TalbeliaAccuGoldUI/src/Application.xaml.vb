' Startup code for the application. The shared constructor and the instance constructor both
' initialize the dispatcher helper. The instance constructor then runs a fixed sequence: config
' check, TLS protocol selection, UI culture, logging, crash reporting and usage tracking. The
' shared _logger links these steps, and the exit handler uses it too. The exit handler also stops
' the tracker that startup began.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Threading
Imports CrashReporter
Imports GalaSoft.MvvmLight.Threading
Imports Obdedex.CrashReporter.Crash
Imports Obdedex.Globalization
Imports Obdedex.LogWrapper
Imports Obdedex.LogWrapper.LogWriterNLog
Imports Talbelia.AccuGold.UI.My.Resources
Imports Talbelia.AccuGold.ViewModel
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.IoC
Imports Talbelia.AccuGold.ViewModel.Settings
Imports System.Windows.Controls
Imports Obdedex.BuildingBlocks.Tracking

Partial Class Application

	Private _logger As Logger
	Private _locator As ViewModelLocator

#Region "Constructors"

	Shared Sub New()
		DispatcherHelper.Initialize()
	End Sub

	''' <summary>
	''' InitLogging must run before InitCrashReporting and InitUsageTracking, because both call
	''' _logger.Trace, and _logger stays Nothing until InitLogging assigns it.
	''' </summary>
	Public Sub New()
		' Assure we are not running with a bad config file
		ConfigFileChecker.AssureHealthyConfig()
		' Make sure we are always using the latest TLS encryption
		EnsureUsageOfLatestTlsEncryption()
		' Prepare request for localization
		InitLocalization()
		' Prepare logging system
		InitLogging()
		' Initialize exception catching for crash reports
		InitCrashReporting()
		' Initialize usage tracking
		InitUsageTracking()
		' Initialize DispatcherHelper
		DispatcherHelper.Initialize()
	End Sub

#End Region

	Friend ReadOnly Property Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
		<DebuggerHidden()>
		Get
			Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Assembly.GetExecutingAssembly())
		End Get
	End Property

	Private Shared Sub EnsureUsageOfLatestTlsEncryption()
		' The assignment replaces the process-wide protocol set used by ServicePointManager with
		' only TLS 1.1 and TLS 1.2. Any protocol not in this bitwise combination is no longer
		' offered.
		ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12
	End Sub

	Private Sub InitLocalization()
		Dim resourceAssembly As Assembly = Me.GetType().Assembly

		Dim settings As NativeSettings = New NativeSettings()
		Dim settingsWrapper As SettingsWrapper = New SettingsWrapper(settings)
		' Initialize must come before Current is used. The language code saved in the settings
		' becomes the UI culture. The resulting CurrentCulture is then applied to the windows and
		' to XAML binding.
		LocalizationSettings.Initialize(resourceAssembly, ViewResources.ResourceManager)
		LocalizationSettings.Current.SetUICulture(settingsWrapper.SelectedLanguageCode)
		LocalizationSettings.SetApplicationWindowsCulture(LocalizationSettings.Current.CurrentCulture)
		LocalizationSettings.SetXamlBindingLanguage(LocalizationSettings.Current.CurrentCulture)

	End Sub

	Private Sub InitLogging()
		Logger.SetLogWriterFactory(New LogWriterFactory())
		_logger = New Logger("Talbelia.AccuGold.UI.App")
		LogAppStart()
	End Sub

	Private Sub LogAppStart()

		Dim applicationAssembly As Assembly = Me.GetType().Assembly
		' The version logged here is read from the assembly's informational version attribute, not
		' from the assembly version number.
		Dim version As String = applicationAssembly.GetCustomAttribute(Of AssemblyInformationalVersionAttribute)().InformationalVersion
		Dim fullName As String = applicationAssembly.FullName
		_logger.Log(LogLevel.Trace, "Application Start - Version: {0}, FullName: {1}", version, fullName)

	End Sub

	Private Sub InitCrashReporting()
		_logger.Trace("Enter")

		Dim conf As CrashConfiguration = CrashConfiguration.GetStandardConfiguration
		conf.RecipientInformation.MailContent.Body = ApplicationResources.CrashReportEmailBody
		conf.RecipientInformation.MailContent.Name = ApplicationResources.CrashReportEmailName
		conf.RecipientInformation.MailContent.SupportAddress = ApplicationResources.CrashReportEmailSupportAddress
		' Unhandled exceptions in tasks are also sent to the crash handler, in addition to those
		' it catches through the application instance.
		conf.WatchUnhandledTaskExceptions = True

		CrashHandler.InitializeCrashHandler(Me, conf)
		CrashHandler.SetSettingsReference(My.Settings)

	End Sub

	Private Sub InitUsageTracking()
		_logger.Trace("Enter")

		Dim regulator As TrackRegulator = New TrackRegulator()
		regulator.Current = New NullTracker()

		' The tracker is assigned through a new regulator instance but started through the shared
		' CurrentTracker. The exit handler and the drag-and-drop behavior also use that shared
		' CurrentTracker.
		TrackRegulator.CurrentTracker.StartTracking()

	End Sub

	Private Sub ApplicationActivated(sender As Object, e As EventArgs) Handles Me.Activated
		_logger.Trace("Enter")
	End Sub

	Private Sub ApplicationExit(sender As Object, e As ExitEventArgs) Handles Me.[Exit]
		' Stops the tracking that InitUsageTracking started.
		TrackRegulator.CurrentTracker.StopTracking()
		_logger.Info("Good Bye!")
	End Sub

End Class
