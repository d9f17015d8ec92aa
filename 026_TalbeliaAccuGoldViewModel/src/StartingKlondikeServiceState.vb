' ConnectingState subtype that UsbKlondikeClientProxy raises just before starting the session.
Imports Talbelia.Klondike.KlondikeClient.Contracts

Public Class StartingKlondikeServiceState
  Inherits ConnectingState
End Class
