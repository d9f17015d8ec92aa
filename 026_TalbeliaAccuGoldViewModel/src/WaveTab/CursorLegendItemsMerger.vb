Imports System.Collections.ObjectModel

Namespace WaveTab
''' <summary>
''' Merges a list of new wave measurement item and colors into an existing list of items that display in the Cursor legend
''' </summary>
Public NotInheritable Class CursorLegendItemsMerger

    ' Don't allow direct instantiation, as this class is supposed to provide only static methods
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Merges the item data from newvalues into the existing items in oldValues
    ''' </summary>
    ''' <param name="oldValues">The list of existing items that are displayed and should be amended</param>
    ''' <param name="newValues">The list of vaues discovered during the latest recalculation</param>
    Public Shared Sub Merge(oldValues As ObservableCollection(Of MeasurementItemAndColor), newValues As List(Of MeasurementItemAndColor))
        ' Order matters. Removal compares against newValues, so items added in the first step are
        ' never removed. Example: old {A, B} and new {B, C} give {B updated, C}, and A is dropped.
        ' An empty newValues empties oldValues.
        AddOrUpdate(oldValues, newValues)
        RemoveDeprecatedItems(oldValues, newValues)
    End Sub

    ''' <summary>
    ''' Adds items from newValues that do not exist in oldvalues yet to oldValues and updates those that already exist
    ''' </summary>
    ''' <param name="oldValues"></param>
    ''' <param name="newValues"></param>
    Private Shared Sub AddOrUpdate(oldValues As ObservableCollection(Of MeasurementItemAndColor), newValues As List(Of MeasurementItemAndColor))
        For Each newItem In newValues
            Dim wasUpdated = UpdateIfPresent(oldValues, newItem)
            If wasUpdated = False Then
                ' Appended at the end. Matched items keep their position.
                oldValues.Add(newItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Updates an existing item in oldValues if that exists 
    ''' </summary>
    ''' <param name="oldValues">The values to be amended</param>
    ''' <param name="newItem">The item to be found</param>
    ''' <returns>true, if an item was found and updated.</returns>
    Private Shared Function UpdateIfPresent(oldValues As ObservableCollection(Of MeasurementItemAndColor), newItem As MeasurementItemAndColor) As Boolean
        Dim isStillPresent As Boolean = False
        For Each oldItem In oldValues
            ' Reference comparison: only the same IdentifierTriple instance matches. An equal but
            ' distinct triple counts as a new item.
            If newItem.WaveMeasurementItem.IdentifierTriple Is oldItem.WaveMeasurementItem.IdentifierTriple Then
                ' Updated in place, so the existing object and its toggle command stay in the
                ' legend.
                oldItem.UpdateTo(newItem)
                isStillPresent = True
                Exit For
            End If
        Next
        Return isStillPresent
    End Function

    ''' <summary>
    ''' removes all items from oldValues that are no longer present in newValues
    ''' </summary>
    ''' <param name="oldValues">the values to remove from</param>
    ''' <param name="newValues">the newly collected values fro comparison</param>
    Private Shared Sub RemoveDeprecatedItems(oldValues As ObservableCollection(Of MeasurementItemAndColor), newValues As List(Of MeasurementItemAndColor))
        ' Collected first, because removing from oldValues while enumerating it would throw.
        Dim deprecatedItems = FindDeprecatedItems(oldValues, newValues)
        For Each item In deprecatedItems
            oldValues.Remove(item)
        Next
    End Sub

    ''' <summary>
    ''' Finds the items to be removed from oldValues
    ''' </summary>
    ''' <param name="oldValues"></param>
    ''' <param name="newValues"></param>
    ''' <returns>A list of items no longer present in newValues</returns>
    Private Shared Function FindDeprecatedItems(oldValues As ObservableCollection(Of MeasurementItemAndColor), newValues As List(Of MeasurementItemAndColor)) As List(Of MeasurementItemAndColor)
        Dim deprecatedItems As New List(Of MeasurementItemAndColor)
        For Each item In oldValues
            ' Despite its name, this stays True only when no new item matches, and True means the
            ' item gets removed.
            Dim isStillPresent = True
            For Each newItem In newValues
                If newItem.WaveMeasurementItem.IdentifierTriple Is item.WaveMeasurementItem.IdentifierTriple Then
                    isStillPresent = False
                    Exit For
                End If
            Next
            If isStillPresent Then
                deprecatedItems.Add(item)
            End If
        Next
        Return deprecatedItems
    End Function

End Class
End Namespace
