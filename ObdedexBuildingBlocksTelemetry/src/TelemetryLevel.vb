''' <summary>
''' How much the telemetry service may send. None, Off and NoData are one level: nothing is sent.
''' ErrorOnly and CrashesOnly are one level: only events with an exception or at Error level and
''' above are sent. Larger values send more.
''' </summary>
Public Enum TelemetryLevel As Integer
    None = 0
    Off = None
    NoData = None
    ErrorOnly = 1
    CrashesOnly = ErrorOnly
    FullDataAndCrashes = 2
End Enum
