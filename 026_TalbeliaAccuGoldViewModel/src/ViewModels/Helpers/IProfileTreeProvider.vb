' Profile tree access. Listing files, loading the tree and enumerating entries all read through
' the passed IFileSystem abstraction, while GetProfileById searches a tree the caller already
' holds, such as one returned by LoadTree.
Imports System.Collections.Generic
Imports System.IO.Abstractions
Imports Talbelia.Astatine.Yukon

Namespace ViewModels.Helpers
  Public Interface IProfileTreeProvider
    Function GetFilesList(fileSystem As IFileSystem) As IEnumerable(Of FileItem)
    Function LoadTree(fileSystem As IFileSystem) As ProfileTree
    Function GetProfilePath(fileName As String) As Object
    Function GetAllProfileEntries(fileSystem As IFileSystem) As IEnumerable(Of ProfileTreeProfileEntry)
    Function GetProfileById(profileId As String, tree As ProfileTree) As ProfileTreeProfileEntry
  End Interface
End Namespace
