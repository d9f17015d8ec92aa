''' <summary>
''' Immutable countdown value, built either from the raw structure or directly from a seconds count.
''' </summary>
Public Class YukonZeroStabilizingCountdownDurationData
    Public ReadOnly Property RemainingStabilizingSeconds As Integer

    Public Sub New(rawStabilizingCountdownDurationData As RawZeroStabilizingCountdownDurationData)
        RemainingStabilizingSeconds = rawStabilizingCountdownDurationData.RemainingStabilizingSeconds
    End Sub

    Public Sub New(remainingStabilizingSeconds As Integer)
        Me.RemainingStabilizingSeconds = remainingStabilizingSeconds
    End Sub
End Class
