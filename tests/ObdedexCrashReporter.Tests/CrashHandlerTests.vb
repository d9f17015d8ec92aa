Imports System.Configuration
Imports System.IO
Imports System.Runtime.CompilerServices
Imports Obdedex.CrashReporter
Imports Xunit

Public Class CrashHandlerTests
    Implements IDisposable

    Private ReadOnly _reportDirectory As String = Path.Combine(Path.GetTempPath(), "CrashReports-" & Guid.NewGuid().ToString("N"))

    Private Class TestSettings
        Inherits ApplicationSettingsBase

        <UserScopedSetting, DefaultSettingValue("de-DE")>
        Public Property SelectedLanguageCode As String
            Get
                Return CStr(Me("SelectedLanguageCode"))
            End Get
            Set(value As String)
                Me("SelectedLanguageCode") = value
            End Set
        End Property
    End Class

    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Shared Sub LeaveAFaultedTaskUnobserved()
        ' Waiting on the handle does not observe the exception.
        CType(Task.Factory.StartNew(Sub() Throw New InvalidOperationException("Lost in a task")), IAsyncResult).AsyncWaitHandle.WaitOne(5000)
    End Sub

    ''' <summary>
    ''' Set up as the application sets it up (without a WPF application and without asking the
    ''' user); the exception of a task nobody observed reaches the handler.
    ''' </summary>
    <Fact>
    Public Sub UnhandledExceptionLeavesAReport()
        Dim configuration = Crash.CrashConfiguration.GetStandardConfiguration()
        configuration.RecipientInformation.MailContent.SupportAddress = "support@example.invalid"
        configuration.WatchUnhandledTaskExceptions = True
        configuration.ReportDirectory = _reportDirectory
        configuration.OfferReport = False
        Crash.CrashHandler.InitializeCrashHandler(Nothing, configuration)
        Dim settings As New TestSettings()
        Dim unused = settings.SelectedLanguageCode
        Crash.CrashHandler.SetSettingsReference(settings)

        LeaveAFaultedTaskUnobserved()
        For attempt = 1 To 20
            GC.Collect()
            GC.WaitForPendingFinalizers()
            If Directory.Exists(_reportDirectory) AndAlso Directory.GetFiles(_reportDirectory).Any() Then Exit For
            Threading.Thread.Sleep(50)
        Next

        Dim report = File.ReadAllText(Directory.GetFiles(_reportDirectory).Single())
        Assert.Contains("Lost in a task", report)
        Assert.Contains("SelectedLanguageCode = de-DE", report)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_reportDirectory) Then Directory.Delete(_reportDirectory, True)
    End Sub
End Class
