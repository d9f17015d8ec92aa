' Stands in for IZeroconfHost of the Zeroconf package (not served here): the members 027 reads.
Public Interface IZeroconfHost
    ReadOnly Property Id As String
    ReadOnly Property DisplayName As String
    ''' <summary>
    ''' The first IPv4 address the host announced, as text.
    ''' </summary>
    ReadOnly Property IPAddress As String
End Interface
