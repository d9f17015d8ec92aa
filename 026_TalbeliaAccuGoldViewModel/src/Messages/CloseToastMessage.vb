' Message type without data; receiving it is the whole signal to recipients.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class CloseToastMessage
    Inherits MessageBase
End Class
End Namespace
