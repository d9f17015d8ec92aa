' Empty message; its type alone requests an update of the journal index.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
Public Class RequestJournalIndexUpdateMessage : Inherits MessageBase

End Class
End Namespace
