' Connecting state subtype that adds no members to ConnectingState.
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Contracts
Public Class WifiStabilizingState
    Inherits ConnectingState
End Class
End Namespace
