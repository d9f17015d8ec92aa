Imports System.IO
Imports NLog.Config
Imports NLog.Targets

''' <summary>
''' Builds NLog writers and sets the NLog configuration the program ships: the program's log file
''' and the Yukon log file in the log folder under the user's local application data, from Info up.
''' </summary>
Public Class LogWriterFactory
    Implements ICanBuildALogWriter

    ''' <summary>
    ''' The folder the about screen's log export zips.
    ''' </summary>
    Public Shared ReadOnly DefaultLogDirectory As String =
        Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Temp", "Accu-Gold 3", "Logs")

    Private Const Layout As String = "${longdate} ${level:uppercase=true} ${logger} ${message}${onexception:${newline}${exception:format=tostring}}"

    Public Sub New()
        Me.New(DefaultLogDirectory)
    End Sub

    Public Sub New(logDirectory As String)
        Dim config As New LoggingConfiguration()
        Dim yukonFile As New FileTarget("yukonfile") With {.FileName = Path.Combine(logDirectory, "Yukon.log"), .Layout = Layout}
        Dim appFile As New FileTarget("logfile") With {.FileName = Path.Combine(logDirectory, "AccuGold.log"), .Layout = Layout}
        config.AddRule(NLog.LogLevel.Info, NLog.LogLevel.Fatal, yukonFile, "YukonLogger", True)
        config.AddRule(NLog.LogLevel.Info, NLog.LogLevel.Fatal, appFile, "*")
        NLog.LogManager.Configuration = config
    End Sub

    Public Function GetLogWriter(loggerName As String) As IWriteLogs Implements ICanBuildALogWriter.GetLogWriter
        Return New LogWriterNLog(loggerName)
    End Function
End Class
