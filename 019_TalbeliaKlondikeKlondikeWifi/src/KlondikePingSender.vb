' Sends one ICMP echo per call to an address, waiting at most the constructor's timeout in
' milliseconds. Ping reduces the reply to a success flag and logs status and round trip.
' GetPingTime returns the round trip in milliseconds, or -1 for any non-success status, so callers
' can read a negative value as a timeout.
Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeWifi.Contracts

Public Class KlondikePingSender
    Implements ISendKlondikePings
    Private Shared ReadOnly _log As Logger = New Logger(GetType(KlondikePingSender).FullName)

    ''' <summary>
    ''' Milliseconds passed to each Ping.Send; the proxy's default constructor supplies 300.
    ''' </summary>
    Private ReadOnly _timeout As Integer

    Public Sub New(ByVal timeout As Integer)
        _timeout = timeout
    End Sub

    Public Function Ping(endpoint As Net.IPAddress) As Boolean Implements ISendKlondikePings.Ping
        Dim result As Boolean = False
        Dim reply As Net.NetworkInformation.PingReply
        Using sender As New Net.NetworkInformation.Ping
            reply = sender.Send(endpoint, _timeout)
        End Using
        If reply.Status = Net.NetworkInformation.IPStatus.Success Then
            result = True
        End If
        _log.Log(LogLevel.DEBUG1, String.Format("Ping Status: {0}, Ping Timing: {1} ms", reply.Status, reply.RoundtripTime))
        Return result
    End Function

    Public Function GetPingTime(ByVal endpoint As Net.IPAddress) As Integer Implements ISendKlondikePings.GetPingTime
        Dim result As Integer = -1
        Dim reply As Net.NetworkInformation.PingReply
        Using sender As New Net.NetworkInformation.Ping
            reply = sender.Send(endpoint, _timeout)
        End Using
        ' A TimedOut reply leaves result at -1, while a successful 42 ms reply returns 42.
        If reply.Status = Net.NetworkInformation.IPStatus.Success Then
            result = CInt(reply.RoundtripTime)
        End If
        Return result
    End Function
End Class
