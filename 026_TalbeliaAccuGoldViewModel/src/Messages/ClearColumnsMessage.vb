' Carries no data; recipients react to the type itself, a column clearing request.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class ClearColumnsMessage : Inherits MessageBase
End Class
End Namespace
