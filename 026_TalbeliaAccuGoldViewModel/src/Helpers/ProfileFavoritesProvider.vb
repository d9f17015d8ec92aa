' Turns the stored list of favourite profile ids from ProfileFavoritesAdapter into ProfileFileItem
' objects. It matches each id against all profile entries that ProfileTreeProvider finds on the
' given file system. Reading the favourites also deletes stored ids that match no entry, and
' Reorder and RemoveUnavailableProfiles both start from that pruned list before writing back
' through the adapter. The adapter's FavoritesChanged event is re-raised as this class's own
' event, so listeners only need the provider.
Imports System.IO.Abstractions
Imports Talbelia.AccuGold.ViewModel.ViewModels
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers
Imports Talbelia.Astatine.Yukon

Namespace Helpers
    Public Class ProfileFavoritesProvider
        Implements IProvideFavoriteProfiles

        Private ReadOnly _profileFavoritesAdapter As ProfileFavoritesAdapter

        Public Sub New(profileFavoritesAdapter As ProfileFavoritesAdapter)
            _profileFavoritesAdapter = profileFavoritesAdapter
            AddHandler _profileFavoritesAdapter.FavoritesChanged, AddressOf OnFavoritesChanged
        End Sub

        Private Sub OnFavoritesChanged(sender As Object, e As EventArgs)
            RaiseEvent FavoritesChanged(sender, e)
        End Sub

        Public Event FavoritesChanged(sender As Object, e As EventArgs) Implements IProvideFavoriteProfiles.FavoritesChanged

        ''' <summary>
        ''' Walks the favourites in their stored order, so the returned list keeps the user's
        ''' ordering.
        ''' </summary>
        Public Function GetProfileFavorites(fileSystem As IFileSystem) As IEnumerable(Of ProfileFileItem) Implements IProvideFavoriteProfiles.GetProfileFavorites
            Dim profileTreeProvider = New ProfileTreeProvider()
            Dim allProfileEntries = profileTreeProvider.GetAllProfileEntries(fileSystem)
            Dim allAvailableProfileIds = allProfileEntries.Select(Function(x) x.Id)
            Dim profileFavoriteIdList = _profileFavoritesAdapter.Favorites
            Dim favoriteProfiles = New List(Of ProfileFileItem)
            ' ToList iterates over a separate list, so Remove can change the adapter's favourites
            ' during the loop.
            profileFavoriteIdList.ToList().ForEach(Sub(x)
                                                       If allAvailableProfileIds.Contains(x) Then
                                                           Dim availableProfileEntry As ProfileTreeProfileEntry = allProfileEntries.FirstOrDefault(Function(y) y.Id.Equals(x))
                                                           If availableProfileEntry IsNot Nothing Then
                                                               ' For an entry whose Parent is Nothing, the parent
                                                               ' breadcrumb argument is Nothing.
                                                               favoriteProfiles.Add(New ProfileFileItem(profileTreeProvider.GetProfilePath(availableProfileEntry.Profile), availableProfileEntry.Id, availableProfileEntry.GetBreadcrumb(), availableProfileEntry.Label, availableProfileEntry.Parent?.GetBreadcrumb(), availableProfileEntry.LabelLong))
                                                           End If
                                                       Else
                                                           ' Reading therefore has a side effect: an id with no
                                                           ' matching profile entry is removed from storage.
                                                           _profileFavoritesAdapter.Remove(x)
                                                       End If
                                                   End Sub)
            Return favoriteProfiles
        End Function

        Public Sub Remove(profileId As String) Implements IProvideFavoriteProfiles.Remove
            _profileFavoritesAdapter.Remove(profileId)
        End Sub

        ''' <summary>
        ''' Removes the item by id and then inserts it at targetIndex, counted in the list without
        ''' it. Example: with favourites A, B, C, moving C to 0 gives C, A, B. targetIndex must lie
        ''' between 0 and the shortened count, otherwise Insert throws.
        ''' </summary>
        Public Sub Reorder(fileSystem As IFileSystem, item As ProfileFileItem, targetIndex As Integer) Implements IProvideFavoriteProfiles.Reorder
            Dim profileFavorites As List(Of ProfileFileItem) = GetProfileFavorites(fileSystem).ToList()
            Dim profileFavoritesReordered = profileFavorites.Where(Function(p) Not p.Id.Equals(item.Id)).ToList()
            profileFavoritesReordered.Insert(targetIndex, item)

            ' The counts match only when exactly one entry had the item's id. If the item was
            ' absent or duplicated, the reorder is not stored.
            If profileFavorites.Count = profileFavoritesReordered.Count Then
                _profileFavoritesAdapter.SetProfileFavorites(profileFavoritesReordered.Select(Function(e) e.Id))
            End If
        End Sub

        ''' <summary>
        ''' Drops favourites whose profile file is missing on disk. GetProfileFavorites has already
        ''' dropped ids that have no tree entry.
        ''' </summary>
        Public Sub RemoveUnavailableProfiles(fileSystem As IFileSystem) Implements IProvideFavoriteProfiles.RemoveUnavailableProfiles
            Dim profileFavorites As List(Of ProfileFileItem) = GetProfileFavorites(fileSystem).ToList()
            For Each profileFavorite As ProfileFileItem In profileFavorites
                If Not fileSystem.File.Exists(profileFavorite.FilePath) Then
                    _profileFavoritesAdapter.Remove(profileFavorite.Id)
                End If
            Next
        End Sub
    End Class
End Namespace
