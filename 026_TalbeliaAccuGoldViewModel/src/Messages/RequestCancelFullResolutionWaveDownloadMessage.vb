' Empty message requesting that a full resolution wave download be cancelled.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class RequestCancelFullResolutionWaveDownloadMessage : Inherits MessageBase
End Class
End Namespace
