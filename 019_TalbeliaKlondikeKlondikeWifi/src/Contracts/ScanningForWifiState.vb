' Connecting state raised when a connection attempt begins and again before network scanning.
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Contracts
Public Class ScanningForWifiState
    Inherits ConnectingState
End Class
End Namespace
