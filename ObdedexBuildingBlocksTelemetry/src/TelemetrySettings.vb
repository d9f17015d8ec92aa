''' <summary>
''' The values telemetry keeps between runs.
''' </summary>
Friend Interface IHoldTelemetrySettings
    Property AnalyticsLevel As TelemetryLevel
    Property LastLaunchedVersion As String
    Sub Save()
End Interface

''' <summary>
''' Keeps the values in the user's My.Settings.
''' </summary>
Friend Class TelemetrySettings
    Implements IHoldTelemetrySettings

    Public Property AnalyticsLevel As TelemetryLevel Implements IHoldTelemetrySettings.AnalyticsLevel
        Get
            ' Casts the stored setting back to TelemetryLevel; a stored 0 reads as None, the same
            ' level as Off and NoData.
            Return CType(My.Settings.AnalyticsLevel, TelemetryLevel)
        End Get
        Set(value As TelemetryLevel)
            ' Changes stay in memory only; nothing reaches disk until Save is called.
            My.Settings.AnalyticsLevel = value
        End Set
    End Property

    Public Property LastLaunchedVersion As String Implements IHoldTelemetrySettings.LastLaunchedVersion
        Get
            Return My.Settings.LastLaunchedVersion
        End Get
        Set(value As String)
            My.Settings.LastLaunchedVersion = value
        End Set
    End Property

    Public Sub Save() Implements IHoldTelemetrySettings.Save
        ' Writes every changed user setting of My.Settings to disk, not just these two values.
        My.Settings.Save()
    End Sub
End Class
