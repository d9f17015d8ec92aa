' Manages the favorite profile list: it returns favorites as profile items, removes one by id,
' moves one to a target index, drops profiles that are no longer available, and raises
' FavoritesChanged. Every call that touches files takes the file system as a parameter.
Imports System
Imports System.Collections.Generic
Imports System.IO.Abstractions
Imports Talbelia.AccuGold.ViewModel.ViewModels

Namespace Helpers
Public Interface IProvideFavoriteProfiles
    Sub Remove(ByVal profileId As String)
    Sub Reorder(ByVal fileSystem As IFileSystem, ByVal item As ProfileFileItem, ByVal targetIndex As Integer)
    Sub RemoveUnavailableProfiles(ByVal fileSystem As IFileSystem)
    Event FavoritesChanged(ByVal sender As Object, ByVal e As EventArgs)
    Function GetProfileFavorites(ByVal fileSystem As IFileSystem) As IEnumerable(Of ProfileFileItem)
End Interface
End Namespace
