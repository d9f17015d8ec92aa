' Contract callers use to detect a WiFi adapter, count and test networks whose SSID contains one
' of several prefixes, join one with a password and abort a join in progress.
Namespace Contracts
    Public Interface IAmAKlondikeWifi
        Inherits IDisposable

        Function IsWifiAdapterAvailable() As Boolean
        Function IsConnected(ByVal ssidPrefix As String) As Boolean
        Function IsConnected(ByVal ssidPrefixes As IEnumerable(Of String)) As Boolean
        Function AvailableKlondikeWifisCount(ByVal ssidPrefixes As IEnumerable(Of String)) As Integer
        Sub Connect(ByVal ssidPrefix As String, ByVal password As String)
        Sub Connect(ByVal ssidPrefixes As IEnumerable(Of String), ByVal password As String)
        Sub Cancel()
    End Interface
End Namespace
