''' <summary>
''' Holds the raw count of seconds remaining before the device goes to sleep.
''' </summary>
Public Structure RawPendingSleepTimeData
    Public Property SecondsLeftUntilSleep As Integer
End Structure
