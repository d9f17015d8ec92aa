' Friend-scoped empty message, visible inside this assembly, signalling the main view model
' rendered.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Friend Class MainViewModelRenderedMessage : Inherits MessageBase

End Class
End Namespace
