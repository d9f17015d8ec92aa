' Implements IAmAKlondikeWifi on an IAmANativWlanClient and always uses the first adapter the
' client reports. Counting and joining both begin with a blocking scan of that adapter. Connect
' runs one scan per prefix before passing the prefix to the adapter, which treats it as a
' substring. Connection checks combine the adapter state with a substring test on the current
' profile name. Cancel and Dispose are forwarded to the client.
Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeWifi.Contracts

Public Class WifiConnection
    Implements IAmAKlondikeWifi

    Private Shared ReadOnly _log As New Logger(GetType(WifiConnection).FullName)
    ''' <summary>
    ''' Owned by this instance: Dispose disposes it, even when it was passed to the constructor.
    ''' </summary>
    Private ReadOnly _client As IAmANativWlanClient
    Private disposedValue As Boolean


    Public Sub New()
        ' Opens a real native WLAN client; the other constructor accepts any IAmANativWlanClient.
        _client = New NativWifiWlanClientWrapper(New NativeWifi.WlanClient())
    End Sub

    Public Sub New(ByVal wifiClient As IAmANativWlanClient)
        _client = wifiClient
    End Sub

    Public Function IsWifiAdapterAvailable() As Boolean Implements IAmAKlondikeWifi.IsWifiAdapterAvailable
        Dim result As Boolean = True
        ' With the default client, each read of Interfaces lists the adapters again, so the answer
        ' reflects the moment of the call.
        If _client.Interfaces.FirstOrDefault() Is Nothing Then
            result = False
        End If
        _log.Log(LogLevel.Info, $"Wifi adapter available: {result}")
        Return result
    End Function

    Public Function AvailableKlondikeWifisCount(ByVal ssidPrefixes As IEnumerable(Of String)) As Integer Implements IAmAKlondikeWifi.AvailableKlondikeWifisCount
        If ssidPrefixes Is Nothing Then
            Throw New ArgumentNullException(NameOf(ssidPrefixes))
        End If
        Dim foundSSIDs As New List(Of String)()
        ' Throws NoWifiAdapterAvailableException when there is no adapter, and blocks for the
        ' adapter's scan delay.
        Dim allAvailableSSIDs As List(Of String) = GetWifiAdapterInterfaceIfPresent().ScanAvailableNetworks()
        For Each ssid In allAvailableSSIDs
            For Each prefix In ssidPrefixes
                ' Matches by substring and counts repeated SSIDs once: scan results KL-1, KL-1,
                ' HOME with prefix KL give 1.
                If ssid.Contains(prefix) AndAlso Not foundSSIDs.Contains(ssid) Then
                    foundSSIDs.Add(ssid)
                End If
            Next
        Next
        _log.Log(LogLevel.Info, $"Available Klondike WiFis: {foundSSIDs.Count}")
        Return foundSSIDs.Count
    End Function

    Private Function GetWifiAdapterInterfaceIfPresent() As IAmANativWifiInterface
        ' Only the first adapter is ever used; any others are ignored.
        Dim wifiInterface = _client.Interfaces.FirstOrDefault()
        If wifiInterface Is Nothing Then
            Throw New NoWifiAdapterAvailableException()
        End If
        Return wifiInterface
    End Function

    Public Function IsConnected(ByVal ssidPrefix As String) As Boolean Implements IAmAKlondikeWifi.IsConnected
        Return IsConnected(New String() {ssidPrefix})
    End Function

    Public Function IsConnected(ByVal ssidPrefixes As IEnumerable(Of String)) As Boolean Implements IAmAKlondikeWifi.IsConnected
        If ssidPrefixes Is Nothing Then
            Throw New ArgumentNullException(NameOf(ssidPrefixes))
        End If
        Dim isConnectedToKlondikeWifi As Boolean = False
        Dim wifiInterface As IAmANativWifiInterface = GetWifiAdapterInterfaceIfPresent()
        ' The state must be Connected before the profile name is checked; an empty prefix list
        ' gives False.
        If IsConnectedToAWifi(wifiInterface) Then
            For Each ssidPrefix In ssidPrefixes
                If (CheckIfIsConnectedToSSID(wifiInterface, ssidPrefix)) Then
                    isConnectedToKlondikeWifi = True
                    Exit For
                End If
            Next
        End If
        _log.Log(LogLevel.Info, $"Is connected to Klondike WiFi: {isConnectedToKlondikeWifi}")

        Return isConnectedToKlondikeWifi
    End Function

    Private Function IsConnectedToAWifi(ByVal wifiInterface As IAmANativWifiInterface) As Boolean
        Return wifiInterface.InterfaceState = KlondikeWifiInterfaceState.Connected
    End Function

    Private Function CheckIfIsConnectedToSSID(ByVal wifiInterface As IAmANativWifiInterface, ByVal ssidPrefix As String) As Boolean
        ' Substring test on the current profile name, so prefix KL also matches a profile named
        ' MY-KL-2.
        Return wifiInterface.CurrentSSID.Contains(ssidPrefix)
    End Function

    Public Sub Connect(ByVal ssidPrefix As String, ByVal password As String) Implements IAmAKlondikeWifi.Connect
        Connect(New String() {ssidPrefix}, password)
    End Sub

    Public Sub Connect(ByVal ssidPrefixes As IEnumerable(Of String), ByVal password As String) Implements IAmAKlondikeWifi.Connect
        If ssidPrefixes Is Nothing Then
            Throw New ArgumentNullException(NameOf(ssidPrefixes))
        End If
        For Each ssidPrefix In ssidPrefixes
            ' Each prefix costs a full blocking scan; the count only serves as a visibility test
            ' for that single prefix.
            If AvailableKlondikeWifisCount(New String() {ssidPrefix}) > 0 Then
                Dim wifiAdapter = GetWifiAdapterInterfaceIfPresent()
                _log.Log(LogLevel.Info, "Joining Klondike WiFi with Prefix: {0}", ssidPrefix)

                ' The loop does not stop after a join. Every prefix with a visible match is joined
                ' in turn, and each join can wait up to the adapter's timeout.
                wifiAdapter.Connect(ssidPrefix, password)
            End If
        Next
    End Sub

    Public Sub Cancel() Implements IAmAKlondikeWifi.Cancel
        _log.Log(LogLevel.Info, "Enter")
        ' The client flags its current adapter wrappers, so a join that is waiting returns early.
        _client.Cancel()
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                _client.Dispose()
            End If
        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dieser Code wird hinzugefügt, um das Dispose-Muster richtig zu implementieren.
        Dispose(disposing:=True)
    End Sub

End Class
