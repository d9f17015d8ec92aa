' Empty message; its type alone requests quick start mode and the start of measuring.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class SetQuickStartModeAndStartMeasuringMessage : Inherits MessageBase
End Class
End Namespace
