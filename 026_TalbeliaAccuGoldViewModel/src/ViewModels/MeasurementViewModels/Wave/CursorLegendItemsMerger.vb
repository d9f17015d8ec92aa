' Updates a bound ObservableCollection of legend entries in place to match a new list, so existing
' entries are updated rather than replaced. Merge first updates or appends each new entry, then
' removes old entries that have no counterpart in the new list. Entries are matched by reference
' identity of their IdentifierTriple.
Imports System.Collections.ObjectModel

Namespace ViewModels.MeasurementViewModels.Wave
  Public NotInheritable Class CursorLegendItemsMerger
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Adding comes first, so items just appended find themselves in the removal pass and are kept.
    ''' </summary>
    Public Shared Sub Merge(oldValues As ObservableCollection(Of MeasurementItemAndColor), newValues As List(Of MeasurementItemAndColor))
      AddOrUpdate(oldValues, newValues)
      RemoveDeprecatedItems(oldValues, newValues)
    End Sub

    Private Shared Sub AddOrUpdate(oldValues As ObservableCollection(Of MeasurementItemAndColor), newValues As List(Of MeasurementItemAndColor))
      Dim newItem As MeasurementItemAndColor
      For Each newItem In newValues
        If (Not UpdateIfPresent(oldValues, newItem)) Then
          oldValues.Add(newItem)
        End If
      Next
    End Sub

    Private Shared Function UpdateIfPresent(oldValues As ObservableCollection(Of MeasurementItemAndColor), newItem As MeasurementItemAndColor) As Boolean
      Dim valueOverwritten As Boolean = False
      For Each oldItem As MeasurementItemAndColor In oldValues
        ' The comparison uses Is, so triples with equal contents but different instances do not
        ' match. Only the first matching old item is updated, and it keeps its position in the
        ' collection.
        If newItem.WaveMeasurementItem.IdentifierTriple Is oldItem.WaveMeasurementItem.IdentifierTriple Then
          oldItem.UpdateTo(newItem)
          valueOverwritten = True
          Exit For
        End If
      Next

      Return valueOverwritten
    End Function

    ''' <summary>
    ''' Candidates are collected before any Remove call, because removing from oldValues while
    ''' enumerating it with For Each would throw.
    ''' </summary>
    Private Shared Sub RemoveDeprecatedItems(oldValues As ObservableCollection(Of MeasurementItemAndColor), newValues As List(Of MeasurementItemAndColor))
      Dim itemsRemoved As List(Of MeasurementItemAndColor) = FindDeprecatedItems(oldValues, newValues)

      Dim toRemove As MeasurementItemAndColor
      For Each toRemove In itemsRemoved
        oldValues.Remove(toRemove)
      Next
    End Sub

    ''' <summary>
    ''' Compares every old item against every new item. An empty newValues marks every old item for
    ''' removal.
    ''' </summary>
    Private Shared Function FindDeprecatedItems(oldValues As ObservableCollection(Of MeasurementItemAndColor), newValues As List(Of MeasurementItemAndColor)) As List(Of MeasurementItemAndColor)
      Dim itemsRemoved As List(Of MeasurementItemAndColor) = New List(Of MeasurementItemAndColor)()
      For Each oldItem As MeasurementItemAndColor In oldValues
        Dim newItemNotFound As Boolean = True
        Dim newItem As MeasurementItemAndColor
        For Each newItem In newValues
          If newItem.WaveMeasurementItem.IdentifierTriple Is oldItem.WaveMeasurementItem.IdentifierTriple Then
            newItemNotFound = False
            Exit For
          End If
        Next

        If newItemNotFound Then
          itemsRemoved.Add(oldItem)
        End If
      Next

      Return itemsRemoved
    End Function
  End Class

End Namespace
