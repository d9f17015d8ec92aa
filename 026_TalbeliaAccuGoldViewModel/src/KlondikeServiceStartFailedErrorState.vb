' An empty ConnectionErrorState subtype, resolvable through that base by StateAdapter.
Imports Talbelia.Klondike.KlondikeClient.Contracts

Public Class KlondikeServiceStartFailedErrorState
  Inherits ConnectionErrorState
End Class
