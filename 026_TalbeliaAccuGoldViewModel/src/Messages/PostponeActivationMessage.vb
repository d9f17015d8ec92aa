' Empty MessageBase subclass; its type alone requests postponing activation.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class PostponeActivationMessage : Inherits MessageBase
End Class
End Namespace
