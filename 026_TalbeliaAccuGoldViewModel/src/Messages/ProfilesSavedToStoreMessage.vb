' Plain class with no members or base type; it is a pure type signal.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages
    Public Class ProfilesSavedToStoreMessage

    End Class
End Namespace
