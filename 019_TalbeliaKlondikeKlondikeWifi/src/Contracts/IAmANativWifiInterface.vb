' Abstraction over one native WLAN adapter: reports its state and current profile, scans SSIDs,
' joins by SSID text with a password, and can abort the wait for a join.
Namespace Contracts
    Public Interface IAmANativWifiInterface
        Inherits IDisposable
        ReadOnly Property InterfaceState As KlondikeWifiInterfaceState
        ReadOnly Property CurrentSSID As String
        Function ScanAvailableNetworks() As List(Of String)
        Sub Connect(ByVal ssid As String, ByVal password As String)
        Sub Cancel()
    End Interface
End Namespace
