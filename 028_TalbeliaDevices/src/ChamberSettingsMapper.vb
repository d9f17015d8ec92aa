' Builds chamber settings from one flag. Both branches set the same rise time, so only the
' averages-in-peaks value (5 or -3) depends on wave mode.
Imports Talbelia.Devices.Digitizer

Friend Class ChamberSettingsMapper
    Private Sub New()
    End Sub

    Public Shared Function Map(waveModeEnabled As Boolean) As ChamberSettings
        Dim chamberSettings As New ChamberSettings
        If waveModeEnabled Then
            chamberSettings.RiseTimeMicroseconds = 27700
            chamberSettings.AveragesInPeaks = 5
        Else
            chamberSettings.RiseTimeMicroseconds = 27700
            chamberSettings.AveragesInPeaks = -3
        End If

        Return chamberSettings
    End Function
End Class
