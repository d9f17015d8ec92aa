' Connecting state raised while the single matching wifi network is being joined.
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Contracts
Public Class JoiningWifiState
    Inherits ConnectingState
End Class
End Namespace
