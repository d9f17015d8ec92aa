' Folder view model subtype that adds nothing beyond its own type.
Imports Talbelia.Astatine.Yukon

Public Class ProfileTreeCategoryFolderViewModel
    Inherits ProfileTreeFolderViewModel

    Public Sub New(model As ProfileTreeFolderEntry)
        MyBase.New(model)
    End Sub
End Class
