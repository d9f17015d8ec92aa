' Finds device IP addresses by resolving a DNS service type through the injected resolver. Each
' parseable address is returned once, in discovery order.
Imports System.Collections.Generic
Imports System.Net
Imports System.Threading.Tasks
Imports Obdedex.MeasurementFramework

Public Class YukonDeviceScanner

    Private ReadOnly _dnsServiceResolver As IResolveDnsServices

    Public Sub New(dnsServiceResolver As IResolveDnsServices)
        _dnsServiceResolver = dnsServiceResolver
    End Sub

    Public Async Function ScanAsync() As Task(Of IReadOnlyList(Of IPAddress))
        Dim addresses = New List(Of IPAddress)()

        Dim hostInfos = Await _dnsServiceResolver.ResolveHostsAsync("_ag_yukon._tcp.local.")

        For Each hostInfo In hostInfos
            Dim address As IPAddress = Nothing
            ' Host entries whose address text does not parse are skipped. Contains compares
            ' IPAddress values, so duplicate hosts yield only one address.
            If IPAddress.TryParse(hostInfo.IPAddress, address) Then
                If Not addresses.Contains(address) Then
                    addresses.Add(address)
                End If
            End If
        Next

        Return addresses
    End Function
End Class
