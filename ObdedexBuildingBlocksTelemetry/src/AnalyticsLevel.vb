''' <summary>
''' Thresholds on the TelemetryLevel scale that the program compares the chosen level against.
''' </summary>
Public Enum AnalyticsLevel As Integer
    None = TelemetryLevel.None
    Moderate = TelemetryLevel.CrashesOnly
    Full = TelemetryLevel.FullDataAndCrashes
End Enum
