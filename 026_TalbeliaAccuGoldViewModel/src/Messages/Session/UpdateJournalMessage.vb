' GenericMessage carrying an IEnumerable of SessionMetaInfoModel as Content, stored as given
' without materialising or copying the sequence.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.ViewModels.Journal

Namespace Messages.Session

    Public Class UpdateJournalMessage
        Inherits GenericMessage(Of IEnumerable(Of SessionMetaInfoModel))

        Public Sub New(content As IEnumerable(Of SessionMetaInfoModel))
            MyBase.New(content)
        End Sub

    End Class
End Namespace
