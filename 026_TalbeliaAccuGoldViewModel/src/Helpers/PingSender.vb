' Sends single ICMP echo requests with a timeout fixed at construction and reports either
' reachability or the round-trip time.
Imports Obdedex.LogWrapper
Imports System.Net.NetworkInformation
Imports System.Net

Namespace Helpers
Public Class PingSender
    Implements ISendPings

    Private ReadOnly _timeout As Integer
    Private Shared ReadOnly _log As Logger = New Logger(GetType(PingSender).FullName)


    Public Sub New(timeout As Integer)
        _timeout = timeout
    End Sub

    Public Function Ping(endpoint As IPAddress) As Boolean Implements ISendPings.Ping
        Dim result As Boolean = False

        Dim reply As PingReply
        Using pinger As NetworkInformation.Ping = New NetworkInformation.Ping
            ' The timeout is in milliseconds; exceptions from Send are not caught and reach the
            ' caller.
            reply = pinger.Send(endpoint, _timeout)
        End Using
        If reply.Status = IPStatus.Success Then
            result = True
        End If

        ' Logged for every reply, successful or not.
        _log.Log(LogLevel.Debug, $"Ping Status: {reply.Status}, Ping Timing: {reply.RoundtripTime} ms")
        Return result
    End Function

    Public Function GetPingTime(endpoint As IPAddress) As Integer Implements ISendPings.GetPingTime
        ' Minus one means the reply status was not success, e.g. a timeout; otherwise the
        ' round-trip time in milliseconds is returned.
        Dim result As Integer = -1

        Dim reply As PingReply
        Using pinger As NetworkInformation.Ping = New NetworkInformation.Ping
            reply = pinger.Send(endpoint, _timeout)
        End Using
        If reply.Status = IPStatus.Success Then
            result = CType(reply.RoundtripTime, Integer)
        End If

        Return result
    End Function


End Class
End Namespace
