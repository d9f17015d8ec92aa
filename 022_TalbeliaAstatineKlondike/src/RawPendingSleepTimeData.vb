''' <summary>
''' Raw count of seconds left before the device goes to sleep.
''' </summary>
Public Structure RawPendingSleepTimeData
    Public Property SecondsLeftUntilSleep As Integer
End Structure
