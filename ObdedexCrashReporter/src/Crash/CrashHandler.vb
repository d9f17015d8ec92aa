Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text

Namespace Crash
    ''' <summary>
    ''' Writes every unhandled exception into a report file and offers the user an e-mail with it to
    ''' the support address. It sends nothing itself: the user's mail program opens and the user
    ''' decides.
    ''' </summary>
    Public NotInheritable Class CrashHandler

        Private Shared ReadOnly ReportDirectory As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Obdedex", "CrashReports")
        Private Shared _configuration As CrashConfiguration
        Private Shared _offerReport As Boolean
        Private Shared _settings As ApplicationSettingsBase
        Private Shared _lastException As Exception
        Private Shared ReadOnly Lock As New Object()

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Watches the app domain, unobserved tasks if configured, and the dispatcher of the WPF
        ''' application given. The offer is a WPF dialog as well: without an application (Nothing)
        ''' there is no dispatcher and a report is only written.
        ''' </summary>
        Public Shared Sub InitializeCrashHandler(application As Object, configuration As CrashConfiguration)
            If configuration Is Nothing Then Throw New ArgumentNullException(NameOf(configuration))
            If _configuration IsNot Nothing Then RemoveHandlers()
            _configuration = configuration
            _offerReport = application IsNot Nothing
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf OnUnhandledException
            If configuration.WatchUnhandledTaskExceptions Then
                AddHandler TaskScheduler.UnobservedTaskException, AddressOf OnUnobservedTaskException
            End If
            If application IsNot Nothing Then
                DispatcherWatch.Attach(application)
            End If
        End Sub

        Private Shared Sub RemoveHandlers()
            RemoveHandler AppDomain.CurrentDomain.UnhandledException, AddressOf OnUnhandledException
            RemoveHandler TaskScheduler.UnobservedTaskException, AddressOf OnUnobservedTaskException
        End Sub

        ''' <summary>
        ''' The settings whose values go into each report.
        ''' </summary>
        Public Shared Sub SetSettingsReference(settings As ApplicationSettingsBase)
            _settings = settings
        End Sub

        Private Shared Sub OnUnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
            Dim exception = TryCast(e.ExceptionObject, Exception)
            If exception IsNot Nothing Then HandleException(exception)
        End Sub

        Private Shared Sub OnUnobservedTaskException(sender As Object, e As UnobservedTaskExceptionEventArgs)
            HandleException(e.Exception)
        End Sub

        ''' <summary>
        ''' Writes the report and offers it; returns the report's path. The same exception arriving
        ''' again (dispatcher, then app domain) is reported once.
        ''' </summary>
        Public Shared Function HandleException(exception As Exception) As String
            If exception Is Nothing Then Throw New ArgumentNullException(NameOf(exception))
            If _configuration Is Nothing Then Throw New InvalidOperationException("InitializeCrashHandler was not called.")
            Dim reportPath As String
            SyncLock Lock
                If exception Is _lastException Then Return Nothing
                _lastException = exception
                reportPath = WriteReport(exception)
            End SyncLock
            If _offerReport Then
                ReportOffer.Offer(reportPath, _configuration.RecipientInformation.MailContent)
            End If
            Return reportPath
        End Function

        Private Shared Function WriteReport(exception As Exception) As String
            Directory.CreateDirectory(ReportDirectory)
            Dim now = Date.Now
            Dim reportPath = Path.Combine(ReportDirectory, $"CrashReport-{now.ToString("yyyyMMdd-HHmmss-fff", CultureInfo.InvariantCulture)}.txt")
            Dim report As New StringBuilder()
            Dim entry = Reflection.Assembly.GetEntryAssembly()
            report.AppendLine($"Time: {now.ToString("o", CultureInfo.InvariantCulture)}")
            If entry IsNot Nothing Then report.AppendLine($"Application: {entry.GetName().Name} {entry.GetName().Version}")
            report.AppendLine($"OS: {Environment.OSVersion}, CLR: {Environment.Version}, 64-bit process: {Environment.Is64BitProcess}")
            report.AppendLine()
            report.AppendLine(exception.ToString())
            If _settings IsNot Nothing Then
                report.AppendLine()
                report.AppendLine("Settings:")
                For Each value As SettingsPropertyValue In _settings.PropertyValues
                    report.AppendLine($"  {value.Name} = {value.PropertyValue}")
                Next
            End If
            File.WriteAllText(reportPath, report.ToString())
            Return reportPath
        End Function
    End Class
End Namespace
