' Discovers hosts advertising a named service through the Zeroconf library and maps each one into
' a DnsServiceHostInfo. The public method passes the network scan to a private helper that catches
' and logs any failure. Callers therefore get an empty list rather than an exception when
' resolution fails.
Imports Obdedex.LogWrapper
Imports Zeroconf

Public Class DnsServiceResolver
  Implements IResolveDnsServices

  Private Shared ReadOnly Log As Logger = New Logger(GetType(DnsServiceResolver).FullName)

  Public Async Function ResolveHostsAsync(serviceName As String) As Task(Of IReadOnlyList(Of DnsServiceHostInfo)) Implements IResolveDnsServices.ResolveHostsAsync
    Log.Trace("Enter")

    Dim results As New List(Of DnsServiceHostInfo)

    Dim hosts As IReadOnlyList(Of IZeroconfHost) = Await TryResolveHostsAsync(serviceName)
    For Each host As IZeroconfHost In hosts
      results.Add(New DnsServiceHostInfo(host.Id, host.DisplayName, host.IPAddress))
    Next

    Log.Trace("Exit")
    Return results
  End Function

  Private Async Function TryResolveHostsAsync(serviceName As String) As Task(Of IReadOnlyList(Of IZeroconfHost))
    Log.Trace("Enter")

    Dim scanTime As TimeSpan = TimeSpan.FromSeconds(5)

    ' Starts as an empty list so that a failed scan still returns an empty result instead of
    ' Nothing.
    Dim hosts As IReadOnlyList(Of IZeroconfHost) = New List(Of IZeroconfHost)

    ' Any exception from the scan is logged and discarded, leaving hosts as the empty list.
    Try
      hosts = Await ZeroconfResolver.ResolveAsync(serviceName, scanTime, 4, 3000)
      Log.Info($"Service '{serviceName}' resolved to {hosts.Count} hosts")
    Catch ex As Exception
      Log.Error("Zeroconf Exception", ex)
    End Try

    Log.Trace("Exit")
    Return hosts
  End Function
End Class
