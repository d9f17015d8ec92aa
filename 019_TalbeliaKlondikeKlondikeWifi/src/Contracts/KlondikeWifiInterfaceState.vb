' Adapter connection states, translated from native states by the interface wrapper;
' WifiConnection treats only Connected as joined.
Namespace Contracts
    Public Enum KlondikeWifiInterfaceState
        Undefined = 0
        Discovering = 1
        Disconnected = 2
        Associating = 3
        Authenticating = 4
        Connected = 5
        Disconnecting = 6
        NotReady = 7
        AdHocNetworkFormed = 8
    End Enum
End Namespace
