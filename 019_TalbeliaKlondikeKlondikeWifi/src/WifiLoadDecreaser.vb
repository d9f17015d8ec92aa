' Waits until round-trip times to an address settle, with one ping per pass. Each pass uses its
' interval partly for the ping and partly for sleeping, and counts against a timeout. Near the end
' of the timeout, the wait is extended while pings fail or are slow. StateChanged reports a
' WifiStabilizingState once the wait runs long, and Stop ends the wait from another thread.
Imports System.Net
Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeWifi.Contracts

Public Class WifiLoadDecreaser
    Implements IReportAKlondikeState
    Private Shared ReadOnly _log As New Logger(GetType(WifiLoadDecreaser).FullName)
    Private ReadOnly _loadDecreaseTimeOut As Integer
    Private ReadOnly _loadDecreaseSleepInterval As Integer
    Private ReadOnly _pingSender As ISendKlondikePings
    ''' <summary>
    ''' Stays set after Stop until Reset is called, so later waits return at once.
    ''' </summary>
    Private _stopPending As Boolean

    Public Sub New(ByVal pingSender As ISendKlondikePings)
        ' Defaults: 10000 ms timeout and 500 ms per pass.
        Me.New(10000, 500, pingSender)
    End Sub

    Public Sub New(ByVal timeOut As Integer, ByVal sleepInterval As Integer, ByVal pingSender As ISendKlondikePings)
        _loadDecreaseTimeOut = timeOut
        _loadDecreaseSleepInterval = sleepInterval
        _pingSender = pingSender
        _stopPending = False
    End Sub

    Public Event StateChanged As EventHandler(Of KlondikeStateChangedEventArgs) Implements IReportAKlondikeState.StateChanged

    Public Sub WaitForWifiLoadDecrease(ByVal ipEndpoint As IPAddress)
        Dim sleepInterval As Integer = _loadDecreaseSleepInterval
        Dim currentTimeout As Integer = _loadDecreaseTimeOut
        Dim totalWaitTime As Integer = 0
        While currentTimeout > 0 AndAlso (Not _stopPending)
            ' The equality test makes the event fire at most once per wait. With 500 ms passes, it
            ' fires at the start of the eleventh pass, after 5000 ms of counted waiting.
            If totalWaitTime = 10 * _loadDecreaseSleepInterval Then
                RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(New WifiStabilizingState()))
            End If
            Dim pingTime As Integer = _pingSender.GetPingTime(ipEndpoint)
            Threading.Thread.Sleep(CalculateSleepTime(pingTime, sleepInterval))
            currentTimeout -= sleepInterval
            totalWaitTime += sleepInterval
            ' Once less than 2000 ms is left, a failed ping resets the remaining time to 2000 and
            ' a ping over 150 ms adds back one interval. The loop therefore ends only when enough
            ' good pings count the last 2000 ms down, or on Stop.
            currentTimeout += CalculateAdditionalSleepTime(currentTimeout, pingTime, sleepInterval)
            _log.Log(LogLevel.Info, FormatLogStatement(pingTime, totalWaitTime, currentTimeout))
        End While
    End Sub

    Private Function CalculateSleepTime(ByVal pingTime As Integer, ByVal defaultSleepInterval As Integer) As Integer
        Dim newSleepInterval As Integer = defaultSleepInterval
        If pingTime < 0 Then
            ' A failed ping (negative time) counts as 300 ms. With a 500 ms interval that leaves a
            ' 200 ms sleep, while a 120 ms ping leaves 380 and a 700 ms ping leaves 0.
            newSleepInterval -= 300
        Else
            newSleepInterval -= pingTime
        End If
        If newSleepInterval < 0 Then
            newSleepInterval = 0
        End If
        Return newSleepInterval
    End Function

    Private Function CalculateAdditionalSleepTime(ByVal timeLeft As Integer, ByVal pingTime As Integer, ByVal defaultSleepInterval As Integer) As Integer
        Dim additionalSleeping As Integer = 0
        If timeLeft < 2000 Then
            If pingTime < 0 Then
                additionalSleeping = 2000 - timeLeft
            ElseIf pingTime > 150 Then
                additionalSleeping += defaultSleepInterval
            End If
        End If
        Return additionalSleeping
    End Function

    Private Function FormatLogStatement(ByVal pingTime As Integer, ByVal waitTime As Integer, ByVal timeLeft As Integer) As String
        ' Tabs and padding keep the log columns aligned, and negative ping times are printed as
        ' timeout.
        Dim pingTimeFormatted As String = pingTime & " ms" & vbTab
        If pingTime < 0 Then
            pingTimeFormatted = "timeout" & vbTab
        End If
        Dim waitTimeFormatted As String = waitTime & " ms"
        If waitTime < 1000 Then
            waitTimeFormatted &= vbTab
        End If
        If waitTime < 10000 Then
            waitTimeFormatted &= " "
        End If
        Return $"Ping Timing: {pingTimeFormatted}| Wait Time: {waitTimeFormatted} | Timeout in: {timeLeft} ms"
    End Function

    Public Sub [Stop]()
        _stopPending = True
    End Sub

    Public Sub Reset()
        _stopPending = False
    End Sub

End Class
