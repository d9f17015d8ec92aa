' Reports telemetry through Sentry. Start and the level getter and setter hand off to
' SentryWrapper's shared state, and each TrackEvent sends an Info-level message tagged with its
' name. Once Start has run, every message passes the wrapper's level filter: at ErrorOnly these
' Info messages are dropped.
Imports Sentry

Public Class SentryTelemetry
    Implements ITelemetryServiceApi

    Public Sub Start(appSecret As String) Implements ITelemetryServiceApi.Start
        SentryWrapper.Initialize(appSecret)
    End Sub
    Public Sub TrackEvent(name As String) Implements ITelemetryServiceApi.TrackEvent
        SentrySdk.CaptureMessage(name,
            Sub(scope)
                scope.SetTag("event.name", name)
            End Sub,
            SentryLevel.Info)
    End Sub

    Public Sub TrackEvent(name As String, payload As Dictionary(Of String, String)) Implements ITelemetryServiceApi.TrackEvent
        SentrySdk.CaptureMessage(name,
            Sub(scope)
                scope.SetTag("event.name", name)

                ' Add payload as searchable TAGS (strings only)
                For Each kvp In payload
                    ' A tag set later replaces an earlier one with the same key, so a payload
                    ' entry keyed "event.name" overwrites the name tag.
                    scope.SetTag(kvp.Key, kvp.Value)
                Next
            End Sub,
            SentryLevel.Info)
    End Sub

    Public Sub SetAnalyticsLevel(level As TelemetryLevel) Implements ITelemetryServiceApi.SetAnalyticsLevel
        SentryWrapper.SetLogLevel(level)
    End Sub
    Public Function GetAnalyticsLevel() As TelemetryLevel Implements ITelemetryServiceApi.GetAnalyticsLevel
        Return SentryWrapper.GetLogLevel()
    End Function
End Class
