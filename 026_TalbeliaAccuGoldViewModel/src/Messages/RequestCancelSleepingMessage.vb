' Empty MessageBase subclass; its type alone requests cancelling sleeping.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class RequestCancelSleepingMessage : Inherits MessageBase

End Class
End Namespace
