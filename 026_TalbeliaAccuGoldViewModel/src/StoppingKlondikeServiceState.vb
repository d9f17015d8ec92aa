' ConnectingState subtype raised by UsbKlondikeStopSequence after the client stop sequence has
' run.
Imports Talbelia.Klondike.KlondikeClient.Contracts

Public Class StoppingKlondikeServiceState
  Inherits ConnectingState
End Class
