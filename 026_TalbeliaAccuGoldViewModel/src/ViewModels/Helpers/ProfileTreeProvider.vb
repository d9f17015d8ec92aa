' Reads the profile library description from library.json and flattens its folder tree into lists
' of profile entries or of path and breadcrumb pairs. Each public query loads and parses the file
' again through LoadTree, so results reflect the file on disk at call time. Folders are walked
' depth-first in their stored order, and only profile entries add results. A missing library file
' gives an empty tree, and so empty lists.
Imports System.IO
Imports System.IO.Abstractions
Imports Talbelia.Astatine.Yukon

Namespace ViewModels.Helpers
Public Class ProfileTreeProvider
    Implements IProfileTreeProvider

    Public Function GetFilesList(fileSystem As IFileSystem) As IEnumerable(Of FileItem) Implements IProfileTreeProvider.GetFilesList
        Dim profileTree As ProfileTree = LoadTree(fileSystem)

        Dim profileFileNames As List(Of (breadcrumbs As String, fileName As String)) = GetProfilesAsFlatList(profileTree)

        ' Profile files are not opened; each FileItem gets the profile's full library path, its
        ' breadcrumb and DateTime.MinValue.
        Return profileFileNames.Select(Function(x) New FileItem(x.fileName, x.breadcrumbs, DateTime.MinValue))
    End Function

    Public Function GetAllProfileEntries(fileSystem As IFileSystem) As IEnumerable(Of ProfileTreeProfileEntry) Implements IProfileTreeProvider.GetAllProfileEntries
        Dim yukonProfileTree As ProfileTree = LoadTree(fileSystem)

        Return GetProfileEntriesAsFlatList(yukonProfileTree)
    End Function

    Public Function LoadTree(fileSystem As IFileSystem) As ProfileTree Implements IProfileTreeProvider.LoadTree
        Dim libraryJsonPath As String = Path.Combine(ResourcesPathHelper.YukonResourcesPath, "library.json")
        If Not fileSystem.File.Exists(libraryJsonPath) Then
            ' An empty tree with blank fields and the current time, so callers can flatten it
            ' without a null check.
            Return New ProfileTree("", "", DateTime.Now, New List(Of ProfileTreeEntryBase))
        End If

        Dim json As String = fileSystem.File.ReadAllText(libraryJsonPath)
        Dim converter As New ProfileTreeConverter
        Return converter.Convert(json)
    End Function

    ''' <summary>
    ''' Returns a String typed as Object; callers convert it with CStr.
    ''' </summary>
    Public Function GetProfilePath(fileName As String) As Object Implements IProfileTreeProvider.GetProfilePath
        Return Path.Combine(ResourcesPathHelper.ProfileLibraryPath, fileName)
    End Function

    Public Function GetProfileById(profileId As String, tree As ProfileTree) As ProfileTreeProfileEntry Implements IProfileTreeProvider.GetProfileById
        ' Returns Nothing when no entry has a matching Id; with duplicate Ids, the first one in
        ' depth-first order wins.
        Return GetProfileEntriesAsFlatList(tree).FirstOrDefault(Function(e) e.Id.Equals(profileId))
    End Function

    Private Function GetProfilesAsFlatList(tree As ProfileTree) As List(Of (breadcrumbs As String, fileName As String))
        Dim result = New List(Of (breadcrumbs As String, fileName As String))()
        tree.Entries.ToList().ForEach(Sub(x) AddProfile(x, result))

        Return result
    End Function

    Private Function GetProfileEntriesAsFlatList(tree As ProfileTree) As List(Of ProfileTreeProfileEntry)
        Dim result = New List(Of ProfileTreeProfileEntry)()
        tree.Entries.ToList().ForEach(Sub(x) AddProfile(x, result))

        Return result
    End Function

    ''' <summary>
    ''' Recursing into folders in place keeps the tree's order, so a folder's profiles appear where
    ''' the folder sits among its siblings. Entries that are neither folders nor profiles are
    ''' skipped.
    ''' </summary>
    Private Sub AddProfile(item As ProfileTreeEntryBase, profiles As List(Of (breadcrumbs As String, fileName As String)))
        If TypeOf item Is ProfileTreeFolderEntry Then
            CType(item, ProfileTreeFolderEntry).Entries.ToList().ForEach(Sub(x) AddProfile(x, profiles))
        ElseIf TypeOf item Is ProfileTreeProfileEntry Then
            Dim entry = CType(item, ProfileTreeProfileEntry)
            Dim profilePath = GetProfilePath(entry.Profile)
            profiles.Add((entry.GetBreadcrumb(), CStr(profilePath)))
        End If
    End Sub

    ''' <summary>
    ''' Same walk as the overload above, but it collects the entries themselves, so profile paths
    ''' are not resolved.
    ''' </summary>
    Private Sub AddProfile(item As ProfileTreeEntryBase, profiles As List(Of ProfileTreeProfileEntry))
        If TypeOf item Is ProfileTreeFolderEntry Then
            CType(item, ProfileTreeFolderEntry).Entries.ToList().ForEach(Sub(x) AddProfile(x, profiles))
        ElseIf TypeOf item Is ProfileTreeProfileEntry Then
            Dim entry = CType(item, ProfileTreeProfileEntry)
            profiles.Add(entry)
        End If
    End Sub
End Class
End Namespace
