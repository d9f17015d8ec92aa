Imports System.Collections.ObjectModel
Imports System.IO
Imports NLog.Targets

''' <summary>
''' Writes the entries of one logger name through the NLog logger of that name.
''' </summary>
Public Class LogWriterNLog
    Inherits Base.LogWriter

    Private ReadOnly _logger As NLog.Logger

    Public Sub New(loggerName As String)
        MyBase.New(loggerName)
        _logger = NLog.LogManager.GetLogger(loggerName)
    End Sub

    ''' <summary>
    ''' The most verbose level NLog lets through for this name, read at each call, so a changed
    ''' NLog configuration applies at once.
    ''' </summary>
    Public Overrides ReadOnly Property CurrentLogLevel As LogLevel
        Get
            If _logger.IsTraceEnabled Then Return LogLevel.Trace
            If _logger.IsDebugEnabled Then Return LogLevel.Debug
            If _logger.IsInfoEnabled Then Return LogLevel.Info
            If _logger.IsWarnEnabled Then Return LogLevel.Warn
            If _logger.IsErrorEnabled Then Return LogLevel.Error
            Return LogLevel.Fatal
        End Get
    End Property

    Public Overrides Function GetLogFilePaths() As ReadOnlyCollection(Of String)
        Dim paths As New List(Of String)
        Dim config = NLog.LogManager.Configuration
        If config IsNot Nothing Then
            Dim logEvent As New NLog.LogEventInfo(NLog.LogLevel.Info, LoggerName, "")
            For Each target In config.AllTargets.OfType(Of FileTarget)()
                paths.Add(Path.GetFullPath(target.FileName.Render(logEvent)))
            Next
        End If
        Return New ReadOnlyCollection(Of String)(paths)
    End Function

    Public Overrides Sub Log(wrapperType As Type, level As LogLevel, logStatement As String)
        Log(wrapperType, level, logStatement, Nothing)
    End Sub

    Public Overrides Sub Log(wrapperType As Type, level As LogLevel, logStatement As String, ex As Exception)
        Dim logEvent As New NLog.LogEventInfo(ToNLogLevel(level), LoggerName, logStatement) With {.Exception = ex}
        _logger.Log(wrapperType, logEvent)
    End Sub

    ''' <summary>
    ''' Each level goes to the NLog level whose bucket holds it: Alert to Fatal, Errors to Error,
    ''' Warning to Warn, Notice to Info, InfoMinor to Debug, Verbose to Trace.
    ''' </summary>
    Friend Shared Function ToNLogLevel(level As LogLevel) As NLog.LogLevel
        If level <= LogLevel.Alert Then Return NLog.LogLevel.Fatal
        If level <= LogLevel.Error Then Return NLog.LogLevel.Error
        If level <= LogLevel.Warn Then Return NLog.LogLevel.Warn
        If level <= LogLevel.Info Then Return NLog.LogLevel.Info
        If level <= LogLevel.Debug Then Return NLog.LogLevel.Debug
        If level <= LogLevel.Trace Then Return NLog.LogLevel.Trace
        Return NLog.LogLevel.Off
    End Function
End Class
