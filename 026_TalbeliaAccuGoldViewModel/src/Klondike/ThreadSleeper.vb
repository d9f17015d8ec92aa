Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Klondike
Public Class ThreadSleeper
    Implements ICanSleep

    ''' <summary>
    ''' uses the thread sleep function
    ''' </summary>
    Public Sub Sleep(ByVal milliseconds As Integer) Implements ICanSleep.Sleep
        ' Blocks the calling thread. Negative values other than -1 throw.
        Threading.Thread.Sleep(milliseconds)
    End Sub
End Class
End Namespace
