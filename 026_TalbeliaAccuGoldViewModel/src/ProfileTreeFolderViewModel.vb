' Read-only view model over a profile tree folder entry, taking its label and breadcrumb straight
' from the model.
Imports GalaSoft.MvvmLight
Imports Talbelia.Astatine.Yukon

Public Class ProfileTreeFolderViewModel
    Inherits ViewModelBase

    Private ReadOnly _model As ProfileTreeFolderEntry

    Public ReadOnly Property Breadcrumb As String
        Get
            ' Recomputed from the model on every read, with no change notification.
            Return Model.GetBreadcrumb()
        End Get
    End Property

    Public ReadOnly Property Label As String
        Get
            Return Model.Label
        End Get
    End Property

    Public ReadOnly Property Model As ProfileTreeFolderEntry
        Get
            Return _model
        End Get
    End Property

    Public Sub New(model As ProfileTreeFolderEntry)
        _model = model
    End Sub
End Class
