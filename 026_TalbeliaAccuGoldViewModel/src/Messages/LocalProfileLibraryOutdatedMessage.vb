' Message type without data; its type alone tells recipients what happened.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class LocalProfileLibraryOutdatedMessage
    Inherits MessageBase
End Class
End Namespace
