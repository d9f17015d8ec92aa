''' <summary>
''' What the program calls: the service's calls, a three-part event and the update check.
''' </summary>
Public Interface ITelemetry
    Inherits ITelemetryServiceApi
    Overloads Sub TrackEvent(category As String, name As String, action As String)
    Function IsFirstLaunchAfterUpdate() As Boolean
End Interface
