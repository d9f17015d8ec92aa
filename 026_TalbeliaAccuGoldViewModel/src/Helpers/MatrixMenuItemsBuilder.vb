' Builds the sensor-to-item-type table for the matrix menu from the global sensor definitions. The
' steps run in order: drop hidden sensors and item types and keep only the main and additional
' categories, then sort each sensor's item types by label. After that, order the sensors by
' descending item-type count with the digitizer moved to the front, and wrap the result as
' read-only. All members are shared and the class cannot be instantiated.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Helpers
    Public NotInheritable Class MatrixMenuItemsBuilder
        Private Shared ReadOnly Log As Logger = New Logger("Talbelia.AccuGold.ViewModel.Helpers.MatrixMenuItemsBuilder")

        ''' <summary>
        ''' These sensors are skipped entirely, matched with the collection's default equality.
        ''' </summary>
        Private Shared ReadOnly _hiddenSensors As ReadOnlyCollection(Of SensorType) = New ReadOnlyCollection(Of SensorType)(
            New List(Of SensorType) From
            {
                Sensors.Null,
                StandardSensorTypes.EmptySensor
            })

        ''' <summary>
        ''' These item types are left out for every sensor.
        ''' </summary>
        Private Shared ReadOnly _hiddenItems As ReadOnlyCollection(Of ItemType) = New ReadOnlyCollection(Of ItemType)(
            New List(Of ItemType) From
            {
                ItemTypes.FWHMRate
            })

        Private Sub New()

        End Sub

        Public Shared Function BuildMatrixMenuItems() As ReadOnlyItemTypesDictionary
            ' The calls run inside out: filtering and the label sort first, then count ordering,
            ' then the read-only wrapping.
            Return ReadOnlyItemTypesDictionary.Create(ReOrderSensorsByItemTypeCount(FilterSensorItemTypesForCustomProfile(SensorItemTypeDefinitions.SensorItemTypes)))
        End Function

        Private Shared Function FilterSensorItemTypesForCustomProfile(sensorItemTypes As ReadOnlyItemTypesDictionary) As ItemTypesDictionary
            Dim filteredSensorItemTypes = New ItemTypesDictionary()
            For Each kvPair As KeyValuePair(Of SensorType, ReadOnlyCollection(Of ItemType)) In sensorItemTypes
                If _hiddenSensors.Contains(kvPair.Key) Then
                    Continue For
                End If

                For Each itemType As ItemType In kvPair.Value
                    If _hiddenItems.Contains(itemType) Then
                        Continue For
                    End If

                    ' Categories are compared by reference, and an item type of any other category
                    ' is dropped. A sensor whose items are all dropped never gets an Add call.
                    If itemType.Category Is StandardItemTypeCategories.Main Then
                        filteredSensorItemTypes.Add(kvPair.Key, itemType)
                    ElseIf itemType.Category Is StandardItemTypeCategories.Additional Then
                        filteredSensorItemTypes.Add(kvPair.Key, itemType)
                    End If
                Next
            Next

            filteredSensorItemTypes = SortDictionaryForValue(filteredSensorItemTypes)

            Return filteredSensorItemTypes
        End Function

        Private Shared Function SortDictionaryForValue(inputDictionary As ItemTypesDictionary) As ItemTypesDictionary
            Dim orderedSensorItemTypes As New ItemTypesDictionary()
            For Each kvPair As KeyValuePair(Of SensorType, Collection(Of ItemType)) In inputDictionary
                Dim itemTypes As Collection(Of ItemType) = kvPair.Value
                ' LINQ Order By is stable, so item types with equal labels keep their input order.
                Dim orderedItemTypes = From itemType In itemTypes Order By itemType.LabelResource.Label

                For Each itemType As ItemType In orderedItemTypes
                    orderedSensorItemTypes.Add(kvPair.Key, itemType)
                Next
            Next

            Return orderedSensorItemTypes
        End Function

        Private Shared Function ReOrderSensorsByItemTypeCount(itemTypesDictionary As ItemTypesDictionary) As IDictionary
            Dim orderedSortedDictionary = OrderByCount(itemTypesDictionary)
            Return PutDigitizerAtFirstPositionAndOrderOthersByCount(orderedSortedDictionary)
        End Function

        Private Shared Function PutDigitizerAtFirstPositionAndOrderOthersByCount(sortedDictionary As SortedDictionary(Of Integer, Tuple(Of SensorType, ICollection(Of ItemType)))) As OrderedDictionary
            Dim res As New OrderedDictionary()

            For Each pair In sortedDictionary.ToList()
                ' The digitizer is inserted at index 0 wherever it sits in count order. Every
                ' other sensor is appended, so the rest keep their descending-count order.
                If pair.Value.Item1.Equals(Sensors.Digitizer) Then
                    res.Insert(0, pair.Value.Item1, pair.Value.Item2)

                Else
                    res.Add(pair.Value.Item1, pair.Value.Item2)
                End If
            Next

            Return res
        End Function

        Private Shared Function OrderByCount(itemTypesDictionary As ItemTypesDictionary) As SortedDictionary(Of Integer, Tuple(Of SensorType, ICollection(Of ItemType)))
            Dim res As New SortedDictionary(Of Integer, Tuple(Of SensorType, ICollection(Of ItemType)))()

            For Each pair In itemTypesDictionary
                ' Subtracting from Integer.MaxValue turns a larger count into a smaller key, so
                ' the ascending SortedDictionary lists the biggest sensors first. For example,
                ' counts 5 and 3 give keys MaxValue-5 and MaxValue-3, which puts the 5-item sensor
                ' ahead.
                Dim pos As Integer = Integer.MaxValue - pair.Value.Count
                Dim element = New Tuple(Of SensorType, ICollection(Of ItemType))(pair.Key, pair.Value)
                Try
                    ' On a tie, the later sensor is moved one key lower and so appears before the
                    ' earlier one. If that key is also taken, it keeps moving lower until a free
                    ' key is found.
                    While res.ContainsKey(pos)
                        pos -= 1
                    End While
                    res.Add(pos, element)
                Catch ex As Exception
                    ' On any exception the sensor is logged at alert level with its key, label and
                    ' count, and left out of the result. The loop then goes on with the next
                    ' sensor.
                    Log.Log(LogLevel.Alert, ex, "Exception in 'OrderByCount'. Key: {0}, Label: {1}, Count {2}", pos, pair.Key.LabelResource.Label, pair.Value.Count)
                End Try

            Next

            Return res
        End Function
    End Class
End Namespace
