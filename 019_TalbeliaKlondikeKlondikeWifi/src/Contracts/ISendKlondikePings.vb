' Contract for reachability checks and round-trip times to an IP address; WifiLoadDecreaser reads
' a negative GetPingTime as a failed ping.
Imports System.Net

Namespace Contracts
    Public Interface ISendKlondikePings
        Function Ping(ByVal endpoint As IPAddress) As Boolean
        Function GetPingTime(ByVal endpoint As IPAddress) As Integer
    End Interface
End Namespace
