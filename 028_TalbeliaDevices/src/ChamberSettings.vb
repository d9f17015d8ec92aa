''' <summary>
''' Holds a chamber's peak-averaging count and rise time. MergeFrom copies both values from another
''' instance, and wave mode counts as enabled only when the averaging count exceeds zero.
''' </summary>
Public Class ChamberSettings
    Public Property AveragesInPeaks As Integer = 3
    Public Property RiseTimeMicroSeconds As Integer = 27700

    Public Sub MergeFrom(chamberSettings As ChamberSettings)
        AveragesInPeaks = chamberSettings.AveragesInPeaks
        RiseTimeMicroSeconds = chamberSettings.RiseTimeMicroSeconds
    End Sub

    Public ReadOnly Property IsWaveModeEnabled As Boolean
        Get
            Return AveragesInPeaks > 0
        End Get
    End Property
End Class
