Imports System.Collections
Imports System.Collections.ObjectModel

Namespace Types

    ''' <summary>
    ''' The item types of each sensor, in the order they were added.
    ''' </summary>
    Public Class ItemTypesDictionary
        Inherits Dictionary(Of SensorType, Collection(Of ItemType))

        ''' <summary>
        ''' Adds one item type to the sensor's list, starting the list on the sensor's first item.
        ''' </summary>
        Public Overloads Sub Add(sensorType As SensorType, itemType As ItemType)
            Dim itemTypes As Collection(Of ItemType) = Nothing
            If Not TryGetValue(sensorType, itemTypes) Then
                itemTypes = New Collection(Of ItemType)
                MyBase.Add(sensorType, itemTypes)
            End If
            itemTypes.Add(itemType)
        End Sub

    End Class

    ''' <summary>
    ''' A fixed copy of the item types of each sensor, in the source's order.
    ''' </summary>
    Public Class ReadOnlyItemTypesDictionary
        Inherits ReadOnlyDictionary(Of SensorType, ReadOnlyCollection(Of ItemType))

        Private Sub New(dictionary As IDictionary(Of SensorType, ReadOnlyCollection(Of ItemType)))
            MyBase.New(dictionary)
        End Sub

        ''' <summary>
        ''' Copies a dictionary whose keys are sensor types and whose values are collections of
        ''' item types (an ItemTypesDictionary, or any IDictionary such as an OrderedDictionary).
        ''' </summary>
        Public Shared Function Create(source As IDictionary) As ReadOnlyItemTypesDictionary
            ' Entries are only added, so the copy enumerates in the source's order.
            Dim copy As New Dictionary(Of SensorType, ReadOnlyCollection(Of ItemType))
            For Each entry As DictionaryEntry In source
                copy.Add(DirectCast(entry.Key, SensorType), New ReadOnlyCollection(Of ItemType)(DirectCast(entry.Value, IEnumerable).Cast(Of ItemType)().ToList()))
            Next
            Return New ReadOnlyItemTypesDictionary(copy)
        End Function

        ''' <summary>
        ''' The item types of the sensor, or an empty list for a sensor not in the dictionary.
        ''' </summary>
        Public Function ItemIDictionary(sensorType As SensorType) As ReadOnlyCollection(Of ItemType)
            Dim itemTypes As ReadOnlyCollection(Of ItemType) = Nothing
            If sensorType IsNot Nothing AndAlso TryGetValue(sensorType, itemTypes) Then Return itemTypes
            Return New ReadOnlyCollection(Of ItemType)(New List(Of ItemType))
        End Function

    End Class

End Namespace
