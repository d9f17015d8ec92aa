Imports System.Net

Namespace Helpers
''' <summary>
''' Sends a simple Internet control message.
''' </summary>
Public Interface ISendPings
    ''' <summary>
    ''' Returns true, if remote is reachable, false otherwise.
    ''' </summary>
    Function Ping(ByVal endpoint As IPAddress) As Boolean

    ''' <summary>
    ''' Returns roundtrip time if remote is reachable, zero otherwise.
    ''' </summary>
    ''' <returns>Positive value on success, zero on any failure.</returns>
    Function GetPingTime(ByVal endpoint As IPAddress) As Integer
End Interface
End Namespace
