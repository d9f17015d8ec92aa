' Wraps a profile tree category and builds view models for its children when constructed. It
' recurses into subcategories, so the whole subtree exists up front. Folder entries get plain
' ProfileTreeFolderViewModel wrappers and profile entries get ProfileTreeProfileViewModel. The
' favorites adapter and file system are handed down to every category and profile below.
Imports System.IO.Abstractions
Imports GalaSoft.MvvmLight
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.Astatine.Yukon

Public Class ProfileTreeCategoryViewModel
    Inherits ViewModelBase

    Private ReadOnly _model As ProfileTreeCategoryEntry
    Private ReadOnly _entries As List(Of ViewModelBase)

    Public ReadOnly Property Breadcrumb As String
        Get
            Return Model.GetBreadcrumb()
        End Get
    End Property

    Public ReadOnly Property Label As String
        Get
            Return Model.Label
        End Get
    End Property

    Public ReadOnly Property Model As ProfileTreeCategoryEntry
        Get
            Return _model
        End Get
    End Property

    ''' <summary>
    ''' Filled once by the constructor in the model's entry order and not rebuilt afterwards.
    ''' </summary>
    Public ReadOnly Property Entries As List(Of ViewModelBase)
        Get
            Return _entries
        End Get
    End Property

    Public Sub New(model As ProfileTreeCategoryEntry, profileFavoritesAdapter As ProfileFavoritesAdapter, fileSystem As IFileSystem)
        _model = model
        _entries = New List(Of ViewModelBase)

        For Each entry In _model.Entries
            ' Category is tested first, so an entry matching several types takes the category
            ' branch; entries of none of the three types are skipped.
            If TypeOf entry Is ProfileTreeCategoryEntry Then
                _entries.Add(New ProfileTreeCategoryViewModel(DirectCast(entry, ProfileTreeCategoryEntry), profileFavoritesAdapter, fileSystem))
            ElseIf TypeOf entry Is ProfileTreeFolderEntry Then
                _entries.Add(New ProfileTreeFolderViewModel(DirectCast(entry, ProfileTreeFolderEntry)))
            ElseIf TypeOf entry Is ProfileTreeProfileEntry Then
                _entries.Add(New ProfileTreeProfileViewModel(DirectCast(entry, ProfileTreeProfileEntry), profileFavoritesAdapter, fileSystem))
            End If
        Next
    End Sub

End Class
