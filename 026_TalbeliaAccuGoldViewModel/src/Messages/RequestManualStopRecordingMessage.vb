' Empty message whose type alone requests stopping a manual recording.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class RequestManualStopRecordingMessage : Inherits MessageBase
End Class
End Namespace
