' Empty MessageBase subclass; its type alone requests closing the welcome screen.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class CloseWelcomeScreenMessage : Inherits MessageBase
End Class
End Namespace
