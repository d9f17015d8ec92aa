Imports Obdedex.LogWrapper

''' <summary>
''' Data type to contain information about pending sleep time on the unit
''' </summary>
Public Class YukonPendingSleepTimeData

    ''' <summary>Number of seconds remaining until the device goes to sleep</summary>
    ''' <value>The number of seconds remaining in the sleep timer.</value>
    Public ReadOnly Property SecondsLeftUntilSleep As Integer

    ''' <summary>
    ''' The value is stored unchanged; zero or negative seconds are kept as given.
    ''' </summary>
    Public Sub New(rawPendingSleepTimeData As RawPendingSleepTimeData)
        SecondsLeftUntilSleep = rawPendingSleepTimeData.SecondsLeftUntilSleep
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="YukonPendingSleepTimeData"/> class.
    ''' </summary>
    ''' <param name="secondsLeftUntilSleep">The number of seconds left until the device goes to sleep.</param>
    Public Sub New(ByVal secondsLeftUntilSleep As Integer)
        Me.SecondsLeftUntilSleep = secondsLeftUntilSleep
    End Sub

End Class
