Imports System.IO
Imports System.Threading
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.LogWrapper.LogWriterNLog
Imports Talbelia.AccuGold.UI
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Xunit

''' <summary>
''' Application.New's steps that are not WPF, in its order: the watchdog takes the instance first,
''' then logging starts; a second instance hands its command line to the first.
''' </summary>
Public Class StartTests
    Implements IDisposable

    Private ReadOnly _logDirectory As String = Path.Combine(Path.GetTempPath(), "StartTests-" & Guid.NewGuid().ToString("N"))

    <Fact>
    Public Sub StartLogsTheProgramVersionAndTheWatchdogLogsTheSecondInstance()
        Dim first As New ApplicationInstanceWatchdog()
        Dim log = ApplicationStartLog.InitLogging(New LogWriterFactory(_logDirectory))
        Assert.False(first.IsOtherInstanceRunning)
        first.StartListeningToOtherInstances()

        Dim received As String() = Nothing
        Messenger.Default.Register(Of NewAppInstanceDetectedMessage)(Me, Sub(m) received = m.StartupArguments)
        Dim second As New ApplicationInstanceWatchdog()
        Assert.True(second.IsOtherInstanceRunning)
        second.NotifyOtherInstance({"AccuGold.exe", "session.agold3"})
        SpinWait.SpinUntil(Function() received IsNot Nothing, 10000)
        NLog.LogManager.Flush()

        Assert.Equal({"AccuGold.exe", "session.agold3"}, received)
        Dim version = GetType(ApplicationStartLog).Assembly.GetName().Version
        Assert.True(version > New Version(1, 0))
        ' About and the update check read the view model assembly's version: the same program version.
        Assert.Equal(version, GetType(Talbelia.AccuGold.ViewModel.ViewModelLocator).Assembly.GetName().Version)
        Dim appLog = File.ReadAllText(log.LogWriter.GetLogFilePaths().Single(Function(p) p.EndsWith("AccuGold.log")))
        Assert.Contains($"Application Start - Version: {version.ToString(3)}, FullName: Talbelia.AccuGold, Version={version}", appLog)
        Assert.Contains("Another instance was started and passed its arguments", appLog)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Messenger.Default.Unregister(Me)
        Logger.SetLogWriterFactory(Nothing)
        NLog.LogManager.Configuration = Nothing
        If Directory.Exists(_logDirectory) Then Directory.Delete(_logDirectory, True)
    End Sub
End Class
