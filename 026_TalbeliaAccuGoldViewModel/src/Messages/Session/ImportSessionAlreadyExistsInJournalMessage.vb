Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    ''' <summary>
    ''' An MVVM Light message type that adds no data beyond MessageBase's optional sender and
    ''' target.
    ''' </summary>
    Public Class ImportSessionAlreadyExistsInJournalMessage
        Inherits MessageBase

    End Class
End Namespace
