' Empty message whose type alone requests starting a recording manually.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class RequestManualStartRecordingMessage : Inherits MessageBase
End Class
End Namespace
