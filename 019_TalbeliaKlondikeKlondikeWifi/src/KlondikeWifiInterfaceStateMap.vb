' Translates NativeWifi interface states into the library's own KlondikeWifiInterfaceState enum.
' The shared constructor builds the lookup table once, mapping each of the eight native values to
' the member of the same name.
Imports Talbelia.Klondike.KlondikeWifi.Contracts
Imports NativeWifi

Public Class KlondikeWifiInterfaceStateMap
    Private Shared _defaultInstance As Dictionary(Of Wlan.WlanInterfaceState, KlondikeWifiInterfaceState)

    <CLSCompliant(False), Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811")>
    Public Shared ReadOnly Property [Default] As Dictionary(Of Wlan.WlanInterfaceState, KlondikeWifiInterfaceState)
        Get
            ' Every caller gets the same dictionary instance, so any entry added or removed
            ' through it is seen by all. Indexing with a state outside the eight keys throws
            ' KeyNotFoundException.
            Return _defaultInstance
        End Get
    End Property

    Shared Sub New()
        _defaultInstance = New Dictionary(Of Wlan.WlanInterfaceState, KlondikeWifiInterfaceState) From {
            {Wlan.WlanInterfaceState.Disconnected, KlondikeWifiInterfaceState.Disconnected},
            {Wlan.WlanInterfaceState.Discovering, KlondikeWifiInterfaceState.Discovering},
            {Wlan.WlanInterfaceState.Associating, KlondikeWifiInterfaceState.Associating},
            {Wlan.WlanInterfaceState.Authenticating, KlondikeWifiInterfaceState.Authenticating},
            {Wlan.WlanInterfaceState.Connected, KlondikeWifiInterfaceState.Connected},
            {Wlan.WlanInterfaceState.Disconnecting, KlondikeWifiInterfaceState.Disconnecting},
            {Wlan.WlanInterfaceState.NotReady, KlondikeWifiInterfaceState.NotReady},
            {Wlan.WlanInterfaceState.AdHocNetworkFormed, KlondikeWifiInterfaceState.AdHocNetworkFormed}
        }
    End Sub
End Class
