' Keeps one process-wide Sentry setup. Initialize creates the shared instance under a lock and
' calls SentrySdk.Init with a before-send filter that reads the shared level on each event.
' SetLogLevel changes that level at runtime without reinitializing. Dispose closes the SDK handle
' and clears the initialized flag, so the next Initialize runs Init again.
Imports Sentry

Public Class SentryWrapper
    Implements IDisposable

    Private Shared _instance As SentryWrapper
    Private _sentry As IDisposable

    Private Shared ReadOnly _gate As Object = New Object()

    Private Shared _initialized As Boolean = False
    ''' <summary>
    ''' Starts at None, so the filter drops every event until SetLogLevel sets another level.
    ''' </summary>
    Private Shared _level As TelemetryLevel = TelemetryLevel.None
    Public Sub Dispose() Implements IDisposable.Dispose
        _initialized = False

        If _sentry IsNot Nothing Then
            ' Errors from closing the SDK are swallowed and the handle is cleared anyway, so a
            ' second Dispose does nothing.
            Try
                _sentry.Dispose()
            Catch
            Finally
                _sentry = Nothing
            End Try
        End If
    End Sub

    Public Shared Sub Initialize(appSecret As String)

        SyncLock _gate
            If _instance Is Nothing Then
                _instance = New SentryWrapper()
            End If

            ' Init is skipped only if this class initialized the SDK and it is still enabled. If
            ' Dispose ran or the SDK was closed, Init runs again and replaces the handle.
            If _initialized = True And SentrySdk.IsEnabled = True Then
                Return
            End If

            _instance._sentry = SentrySdk.Init(
                    sub(options)
                        options.Dsn = appSecret
                        options.SetBeforeSend(Function(e)
                                                  ' The level is read when each event is sent, not at
                                                  ' Init, and returning Nothing drops the event.
                                                  If _level = TelemetryLevel.None Then Return Nothing

                                                  If _level = TelemetryLevel.ErrorOnly Then
                                                      ' At ErrorOnly, a plain Info message with no
                                                      ' exception is dropped, while an Error-level message
                                                      ' or any event that carries an exception is kept.
                                                      If e.Exception Is Nothing AndAlso e.Level < SentryLevel.Error Then
                                                          Return Nothing
                                                      End If
                                                  End If
                                                  Return e
                                              End Function)  ' honor runtime off-switch

                        options.SendDefaultPii = False  ' avoid PII unless you *want* it
                        options.SendClientReports = False  ' counts of dropped events would reach the server at the off level
                        options.Debug = False
                        options.DiagnosticLevel = SentryLevel.Info
                        options.Environment = "windows-production"
                    end sub)

            _initialized = True
        End SyncLock
    End Sub

    Public Shared Sub SetLogLevel(level As TelemetryLevel)
        _level = level
    End Sub
    Public Shared Function GetLogLevel() As TelemetryLevel
        Return _level
    End Function
End Class
