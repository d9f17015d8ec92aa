Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' Waits with Thread.Sleep; the commands use it for the pause before a resend.
''' </summary>
Friend Class ThreadSleeper
    Implements ICanSleep

    Public Sub Sleep(milliseconds As Integer) Implements ICanSleep.Sleep
        Threading.Thread.Sleep(milliseconds)
    End Sub
End Class
End Namespace
