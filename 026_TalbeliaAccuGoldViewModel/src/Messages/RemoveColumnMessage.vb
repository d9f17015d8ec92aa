' Asks recipients to remove the given list view column header, passed as the message Content.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session

Namespace Messages
Public Class RemoveColumnMessage : Inherits GenericMessage(Of ListViewColumnHeader)

    Public Sub New(content As ListViewColumnHeader)
        MyBase.New(content)
    End Sub
End Class
End Namespace
