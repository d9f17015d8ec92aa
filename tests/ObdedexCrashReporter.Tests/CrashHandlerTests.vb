Imports System.Configuration
Imports System.IO
Imports Obdedex.CrashReporter
Imports Xunit

Public Class CrashHandlerTests
    Implements IDisposable

    ''' <summary>Where the handler writes its reports; those found there before are left alone.</summary>
    Private Shared ReadOnly ReportDirectory As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Obdedex", "CrashReports")
    Private ReadOnly _before As String() = If(Directory.Exists(ReportDirectory), Directory.GetFiles(ReportDirectory), New String() {})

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

    ''' <summary>
    ''' The task runs on a thread of its own and is waited for on another; both end, so no stack
    ''' (Mono scans them conservatively) keeps it from being collected.
    ''' </summary>
    Private Shared Sub LeaveAFaultedTaskUnobserved()
        ' Waiting on the handle does not observe the exception.
        Dim waiter As New Threading.Thread(Sub() CType(Task.Factory.StartNew(Sub() Throw New InvalidOperationException("Lost in a task"), TaskCreationOptions.LongRunning), IAsyncResult).AsyncWaitHandle.WaitOne(5000))
        waiter.Start()
        waiter.Join()
    End Sub

    ''' <summary>
    ''' Set up as the application sets it up, without a WPF application (so without asking the
    ''' user); the exception of a task nobody observed reaches the handler.
    ''' </summary>
    <Fact>
    Public Sub UnhandledExceptionLeavesAReport()
        Dim configuration = Crash.CrashConfiguration.GetStandardConfiguration()
        configuration.RecipientInformation.MailContent.SupportAddress = "support@example.invalid"
        configuration.WatchUnhandledTaskExceptions = True
        Crash.CrashHandler.InitializeCrashHandler(Nothing, configuration)
        Dim settings As New TestSettings()
        Dim unused = settings.SelectedLanguageCode
        Crash.CrashHandler.SetSettingsReference(settings)

        LeaveAFaultedTaskUnobserved()
        For attempt = 1 To 20
            GC.Collect()
            GC.WaitForPendingFinalizers()
            If NewReports().Any() Then Exit For
            Threading.Thread.Sleep(50)
        Next

        Dim report = File.ReadAllText(NewReports().Single())
        Assert.Contains("Lost in a task", report)
        Assert.Contains("SelectedLanguageCode = de-DE", report)
    End Sub

    Private Function NewReports() As IEnumerable(Of String)
        If Not Directory.Exists(ReportDirectory) Then Return New String() {}
        Return Directory.GetFiles(ReportDirectory).Except(_before)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each report In NewReports().ToList()
            File.Delete(report)
        Next
        ' The folders, once nothing else is left in them.
        Try
            Directory.Delete(ReportDirectory)
            Directory.Delete(Path.GetDirectoryName(ReportDirectory))
        Catch ex As IOException
        End Try
    End Sub
End Class
