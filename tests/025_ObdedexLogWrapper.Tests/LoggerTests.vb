Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Obdedex.LogWrapper
Imports Obdedex.LogWrapper.LogWriterNLog
Imports Xunit

Public Class LoggerTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temporary directory, which Dispose deletes.
    ''' </summary>
    Private ReadOnly _logDirectory As String = Path.Combine(Path.GetTempPath(), "LoggerTests-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Collects written lines in memory so a test can inspect them.
    ''' </summary>
    Private Class TextLines
        Inherits List(Of String)
        Implements IWriteATextLine

        Public Sub WriteLine(text As String) Implements IWriteATextLine.WriteLine
            Add(text)
        End Sub
    End Class

    <Fact>
    Public Sub LoggerWritesThroughNLogIntoTheLogFileAndDropsEntriesBelowItsLevel()
        ' As the program starts: the factory is set first, loggers made afterwards use it.
        Logger.SetLogWriterFactory(New LogWriterFactory(_logDirectory))
        Dim log As New Logger("Talbelia.AccuGold.UI.App")

        log.Log(LogLevel.Information, "Application Start")
        log.Log(LogLevel.Warning, "Port {0} busy", 47806)
        ' Debug and InfoMinor entries fall below the logger's Info level, so the assertion on
        ' "detail" below finds neither of them in the file.
        log.Debug("hidden detail")
        log.Log(LogLevel.InfoMinor, "minor detail")
        ' Entries from the logger with this name go to a separate file and not into the
        ' application log.
        NLog.LogManager.GetLogger("YukonLogger").Info("forwarded to Yukon")
        NLog.LogManager.Flush()

        Dim appLog = File.ReadAllText(Path.Combine(_logDirectory, "AccuGold.log"))
        Assert.Contains("INFO Talbelia.AccuGold.UI.App Application Start", appLog)
        Assert.Contains("WARN Talbelia.AccuGold.UI.App Port 47806 busy", appLog)
        Assert.DoesNotContain("detail", appLog)
        Assert.DoesNotContain("forwarded", appLog)
        Assert.Contains("forwarded to Yukon", File.ReadAllText(Path.Combine(_logDirectory, "Yukon.log")))
        Assert.Equal(LogLevel.Info, log.CurrentLogLevel)
    End Sub

    <Fact>
    Public Sub AFactoryOfTheSameTypeIsIgnoredAndNothingRestoresTheNullWriter()
        Dim first As New TextLines, second As New TextLines
        Logger.SetLogWriterFactory(New LogWriterDebugOutputFactory(first))
        ' A second factory of the same type is ignored, so the warning reaches only the first
        ' list.
        Logger.SetLogWriterFactory(New LogWriterDebugOutputFactory(second))
        Call New Logger("App.Svc").Warn("x")
        Assert.Single(first)
        Assert.Empty(second)

        ' Passing Nothing sets a writer under which new loggers report Fatal as their level.
        Logger.SetLogWriterFactory(Nothing)
        Assert.Equal(LogLevel.Fatal, New Logger("App.Svc").CurrentLogLevel)
    End Sub

    <Fact>
    Public Sub StatementsAreFormattedInvariantlyAndOnlyWhenArgumentsAreGiven()
        Dim lines As New TextLines
        ' This logger takes its factory directly instead of using the shared one.
        Dim log As New Base.Logger("App.Svc", New LogWriterDebugOutputFactory(lines))
        Dim culture = Thread.CurrentThread.CurrentCulture
        ' German culture uses a comma as the decimal separator. The "1.5" expected below shows
        ' that formatting uses the invariant culture.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            log.Log(LogLevel.Info, "value {0}", 1.5)
            ' With an empty argument array the text is not formatted, so the braces stay as
            ' written.
            log.Log(LogLevel.Info, "braces {kept}", New Object() {})
            log.Error("failed", New InvalidOperationException("boom"))
            ' When arguments are given, an index past their end throws FormatException.
            Assert.Throws(Of FormatException)(Sub() log.Log(LogLevel.Info, "bad {1}", 1))
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try

        ' Each line begins with the level and the logger name followed by a dot. The message comes
        ' after "::", and an exception's message is appended after a further "::".
        Assert.StartsWith("Info App.Svc.", lines(0))
        Assert.EndsWith("::value 1.5", lines(0))
        Assert.EndsWith("::braces {kept}", lines(1))
        Assert.EndsWith("::failed::boom", lines(2))
    End Sub

    ''' <summary>
    ''' Resets the shared logger factory and NLog's configuration so that later tests do not inherit
    ''' this test's writer or file targets.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Logger.SetLogWriterFactory(Nothing)
        NLog.LogManager.Configuration = Nothing
        If Directory.Exists(_logDirectory) Then Directory.Delete(_logDirectory, True)
    End Sub
End Class
