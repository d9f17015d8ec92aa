' A thin layer over the settings wrapper that raises FavoritesChanged after each change to the
' stored profile favorites.
Imports System.Collections.ObjectModel
Imports Talbelia.AccuGold.ViewModel.ViewModels

Namespace Helpers
Public Class ProfileFavoritesAdapter
    Private _settings As SettingsWrapper

    Public Event FavoritesChanged(sender As Object, e As EventArgs)

    Public ReadOnly Property Favorites As ReadOnlyCollection(Of String)
        Get
            ' Read from settings on every access; nothing is cached here.
            Return _settings.ProfileFavorites
        End Get
    End Property


    Public Sub New(settingsWrapper As SettingsWrapper)
        _settings = settingsWrapper
    End Sub

    Public Sub Add(profileId As String)
        _settings.AddFavorite(profileId)
        ' Raised after every call, whether or not the settings wrapper actually changed the list.
        RaiseEvent FavoritesChanged(Me, New EventArgs)
    End Sub

    Public Sub Remove(profileId As String)
        _settings.RemoveFavorite(profileId)
        RaiseEvent FavoritesChanged(Me, New EventArgs)
    End Sub

    Public Function IsFavorite(profileId As String) As Boolean
        ' Uses default string equality, so the match is exact and case-sensitive.
        Return _settings.ProfileFavorites.Contains(profileId)
    End Function

    Friend Sub SetProfileFavorites(favorites As IEnumerable(Of String))
        _settings.SetProfileFavorites(favorites)
        RaiseEvent FavoritesChanged(Me, New EventArgs)
    End Sub
End Class
End Namespace
