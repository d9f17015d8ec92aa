' Lets the default drag-and-drop behaviour reorder the list, then reports the move of a profile
' item as an event carrying the item and its final position.
Imports GongSolutions.Wpf.DragDrop
Imports Talbelia.AccuGold.ViewModel.ViewModels

Namespace Helpers
Public Class ProfileFavoritesDropHandler
    Inherits DefaultDropHandler
    Public Event FavoritesOrderChanged(sender As Object, e As EventArgs)

    Public Overrides Sub Drop(dropInfo As IDropInfo)
        MyBase.Drop(dropInfo)
        Dim sourceIndex As Integer = dropInfo.DragInfo.SourceIndex
        ' The insert index is counted with the dragged item still in place, so moving it down
        ' lands one lower after its removal. For example, moving from 1 to insert index 4 gives 3,
        ' moving from 3 to 1 stays 1, and moving from 2 to 3 gives 2, which is no move.
        Dim insertIndex As Integer = If(sourceIndex < dropInfo.InsertIndex, dropInfo.InsertIndex - 1, dropInfo.InsertIndex)
        If sourceIndex <> insertIndex Then
            ' The dragged source item must be a ProfileFileItem; otherwise DirectCast throws.
            RaiseEvent FavoritesOrderChanged(Me, New ProfileFavoritesOrderChangedEventArgs(DirectCast(dropInfo.DragInfo.SourceItem, ProfileFileItem), insertIndex))
        End If
    End Sub

End Class

Public Class ProfileFavoritesOrderChangedEventArgs
    Inherits EventArgs

    Private _Item As ProfileFileItem
    Private _InsertIndex As Integer

    Sub New(item As ProfileFileItem, insertIndex As Integer)
        _Item = item
        _InsertIndex = insertIndex
    End Sub

    Public ReadOnly Property Item As ProfileFileItem
        Get
            Return _Item
        End Get
    End Property
    Public ReadOnly Property InsertIndex As Integer
        Get
            Return _InsertIndex
        End Get
    End Property
End Class
End Namespace
