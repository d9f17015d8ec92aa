Imports System.Threading
Imports Talbelia.Yukon.YukonProtocol.Contracts

''' <summary>
''' ICanSleep backed by Thread.Sleep; the commands use it for the pause before a resend.
''' </summary>
Friend Class ThreadSleeper
    Implements ICanSleep

    Public Sub Sleep(milliseconds As Integer) Implements ICanSleep.Sleep
        Thread.Sleep(milliseconds)
    End Sub

    Public Sub Sleep(time As TimeSpan) Implements ICanSleep.Sleep
        Thread.Sleep(time)
    End Sub

End Class
