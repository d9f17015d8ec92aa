' Asks recipients to add the given list view column header, which travels as the message Content.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session

Namespace Messages
Public Class AddColumnMessage : Inherits GenericMessage(Of ListViewColumnHeader)

    Sub New(content As ListViewColumnHeader)
        MyBase.New(content)
    End Sub
End Class
End Namespace
