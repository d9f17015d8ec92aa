''' <summary>
''' Asynchronously resolves a service name to a read-only list of host entries.
''' </summary>
Public Interface IResolveDnsServices
    Function ResolveHostsAsync(serviceName As String) As Task(Of IReadOnlyList(Of DnsServiceHostInfo))
End Interface
