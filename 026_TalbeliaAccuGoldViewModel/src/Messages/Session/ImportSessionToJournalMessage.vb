' Holds three MessageBase types: a payload-free failure signal, a request carrying a file name,
' and a success notice carrying a SessionMetaInfoModel.
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class ImportSessionToJournalFailedMessage
        Inherits MessageBase

    End Class

    Public Class ImportSessionToJournalMessage
        Inherits MessageBase

        Public Sub New(fileName As String)
            _FileName = fileName
        End Sub
        Public ReadOnly Property FileName As String
    End Class

    Public Class ImportSessionToJournalSuccessMessage
        Inherits MessageBase

        Public Sub New(session As ViewModels.Journal.SessionMetaInfoModel)
            Me.Session = session
        End Sub

        ''' <summary>
        ''' This is a public field, not a property, so receivers can reassign it and WPF data
        ''' binding cannot read it.
        ''' </summary>
        Public Session As ViewModels.Journal.SessionMetaInfoModel
    End Class
End Namespace
