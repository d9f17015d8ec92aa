Imports System.Reflection
Imports Obdedex.LogWrapper

''' <summary>
''' The first step of the application's start (Application.New): sets the log writer factory and
''' logs the start with the program's version. It holds no WPF type, so the step also runs where
''' WPF does not.
''' </summary>
Public Module ApplicationStartLog

    ''' <summary>
    ''' Loggers made afterwards write through the given factory. Returns the application's logger.
    ''' </summary>
    Public Function InitLogging(logWriterFactory As ICanBuildALogWriter) As Logger
        Logger.SetLogWriterFactory(logWriterFactory)
        Dim log = New Logger("Talbelia.AccuGold.UI.App")
        LogAppStart(log)
        Return log
    End Function

    Private Sub LogAppStart(log As Logger)
        Dim assembly = GetType(ApplicationStartLog).Assembly
        Dim version = assembly.GetCustomAttribute(Of System.Reflection.AssemblyInformationalVersionAttribute).InformationalVersion
        Dim fullName = assembly.FullName

        Dim message = $"Application Start - Version: {version}, FullName: {fullName}"

        log.Log(LogLevel.Information, message)
        ' We forward the most important infos to the Yukon Log, so that it might could be seen in Yukon logfile
        ' after the log level of the app was set to verbose by the user.
        NLog.LogManager.GetLogger("YukonLogger").Log(NLog.LogLevel.Info, message)
    End Sub

End Module
