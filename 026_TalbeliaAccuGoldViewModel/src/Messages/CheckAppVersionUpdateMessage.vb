' Empty MessageBase subclass; its type alone requests an app version update check.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class CheckAppVersionUpdateMessage : Inherits MessageBase

End Class
End Namespace
