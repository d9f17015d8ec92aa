' Empty message; its type alone requests starting in preset mode.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class StartWithPresetModeMessage : Inherits MessageBase
End Class
End Namespace
