' Empty MessageBase subclass; its type alone requests showing the welcome screen.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class ShowWelcomeScreenMessage : Inherits MessageBase
End Class
End Namespace
