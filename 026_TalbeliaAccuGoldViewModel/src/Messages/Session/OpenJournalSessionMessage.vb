' MessageBase carrying a file path string, written once by the constructor into a read-only
' auto-property.
Imports Talbelia.AccuGold.ViewModel.ViewModels
Imports GalaSoft.MvvmLight.Messaging

Namespace Messages.Session

    Public Class OpenJournalSessionMessage
        Inherits MessageBase

        Public Sub New(filePath As String)
            _FilePath = filePath
        End Sub
        Public ReadOnly Property FilePath As String
    End Class
End Namespace
