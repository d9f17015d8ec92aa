''' <summary>
''' The service that sends the events; it holds the level that decides what it sends.
''' </summary>
Public Interface ITelemetryServiceApi
    Sub Start(appSecret As String)
    Sub TrackEvent(name As String)
    Sub TrackEvent(name As String, payload As Dictionary(Of String, String))
    Sub SetAnalyticsLevel(level As TelemetryLevel)
    Function GetAnalyticsLevel() As TelemetryLevel
End Interface
