' Connection error states that end a wifi attempt: no matching network, no adapter, a failed join,
' or several matching networks.
Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Contracts
Public Class WifiNotFoundErrorState
    Inherits ConnectionErrorState
End Class

Public Class NoWifiAdapterAvailableErrorState
    Inherits ConnectionErrorState
End Class

Public Class WifiAutoJoinFailedErrorState
    Inherits ConnectionErrorState
End Class

Public Class MoreThanOneWifiFoundErrorState
    Inherits ConnectionErrorState
End Class
End Namespace
