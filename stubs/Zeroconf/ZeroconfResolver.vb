' Stands in for ZeroconfResolver of the Zeroconf package (not served here). The DNS-SD lookup is
' handed on to the mDNS package Makaretu.Dns.Multicast, on this machine's loopback interface only.
Imports System.Net.NetworkInformation
Imports Makaretu.Dns

Public NotInheritable Class ZeroconfResolver

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Asks once for the instances of the service type (e.g. "_ag_yukon._tcp.local.") and collects
    ''' the answers for the whole scan time. A failing network start is tried again, retries times,
    ''' retryDelayMilliseconds apart.
    ''' </summary>
    Public Shared Async Function ResolveAsync(protocol As String, scanTime As TimeSpan, retries As Integer, retryDelayMilliseconds As Integer) As Task(Of IReadOnlyList(Of IZeroconfHost))
        Dim attempt = 0
        Do
            Try
                Return Await ScanAsync(New DomainName(protocol), scanTime)
            Catch ex As Exception When attempt < retries
                attempt += 1
            End Try
            Await Task.Delay(retryDelayMilliseconds)
        Loop
    End Function

    Private Shared Async Function ScanAsync(service As DomainName, scanTime As TimeSpan) As Task(Of IReadOnlyList(Of IZeroconfHost))
        Dim records As New List(Of ResourceRecord)
        Using mdns As New MulticastService(AddressOf LoopbackOnly) With {.UseIpv6 = False}
            AddHandler mdns.AnswerReceived,
                Sub(sender, e)
                    SyncLock records
                        records.AddRange(e.Message.Answers)
                        records.AddRange(e.Message.AdditionalRecords)
                    End SyncLock
                End Sub
            mdns.Start()
            mdns.SendQuery(service, DnsClass.IN, DnsType.PTR)
            Await Task.Delay(scanTime)
            mdns.Stop()
        End Using

        SyncLock records
            Return FindHosts(service, records)
        End SyncLock
    End Function

    ''' <summary>
    ''' Each instance that the PTR answers name, with the address of the host its SRV record points
    ''' at.
    ''' </summary>
    Private Shared Function FindHosts(service As DomainName, records As List(Of ResourceRecord)) As IReadOnlyList(Of IZeroconfHost)
        Dim hosts As New List(Of IZeroconfHost)
        For Each instance In records.OfType(Of PTRRecord)().Where(Function(x) x.Name = service).Select(Function(x) x.DomainName).Distinct()
            Dim target = records.OfType(Of SRVRecord)().Where(Function(x) x.Name = instance).Select(Function(x) x.Target).FirstOrDefault()
            Dim address = records.OfType(Of ARecord)().FirstOrDefault(Function(x) target IsNot Nothing AndAlso x.Name = target)
            If address IsNot Nothing Then
                hosts.Add(New ZeroconfHost(instance.ToString(), instance.Labels(0), address.Address.ToString()))
            End If
        Next
        Return hosts
    End Function

    ''' <summary>
    ''' Makaretu passes the usable interfaces without the loopback one; this filter uses only the
    ''' loopback interface, so no query leaves this machine.
    ''' </summary>
    Private Shared Function LoopbackOnly(interfaces As IEnumerable(Of NetworkInterface)) As IEnumerable(Of NetworkInterface)
        Return NetworkInterface.GetAllNetworkInterfaces().Where(Function(x) x.NetworkInterfaceType = NetworkInterfaceType.Loopback)
    End Function

    Private NotInheritable Class ZeroconfHost
        Implements IZeroconfHost

        Public Sub New(id As String, displayName As String, ipAddress As String)
            Me.Id = id
            Me.DisplayName = displayName
            Me.IPAddress = ipAddress
        End Sub

        Public ReadOnly Property Id As String Implements IZeroconfHost.Id
        Public ReadOnly Property DisplayName As String Implements IZeroconfHost.DisplayName
        Public ReadOnly Property IPAddress As String Implements IZeroconfHost.IPAddress
    End Class
End Class
