''' <summary>
''' Raw payload carrying the seconds left in the zero-stabilizing countdown.
''' </summary>
Public Structure RawZeroStabilizingCountdownDurationData
    Public Property RemainingStabilizingSeconds As Integer
End Structure
