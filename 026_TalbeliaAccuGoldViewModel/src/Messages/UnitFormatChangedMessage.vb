' Memberless plain class announcing that the unit format changed.
Namespace Messages
Public Class UnitFormatChangedMessage

End Class
End Namespace
