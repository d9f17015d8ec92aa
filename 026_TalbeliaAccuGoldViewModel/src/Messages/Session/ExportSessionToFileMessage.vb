' Holds three message types: two payload-free MessageBase outcome signals, and a request carrying
' a SessionMetaInfo that the constructor stores in a read-only auto-property.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.Journal

Namespace Messages.Session


    Public Class ExportSessionFailedMessage
        Inherits MessageBase

    End Class

    Public Class ExportSessionSuccessMessage
        Inherits MessageBase

    End Class

    Public Class ExportSessionToFileMessage
        Inherits MessageBase

        Public Sub New(session As SessionMetaInfo)
            _Session = session
        End Sub

        Public ReadOnly Property Session As SessionMetaInfo
    End Class
End Namespace
