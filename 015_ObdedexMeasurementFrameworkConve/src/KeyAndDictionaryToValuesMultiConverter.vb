' Resolves the item types for one sensor in a WPF multi-binding: slot 0 carries the sensor key and
' slot 1 the read-only item-types dictionary. It returns the dictionary's entry for that key, and
' ConvertBack always throws because the conversion runs one way only.
Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Obdedex.MeasurementFramework.Common
Imports Obdedex.MeasurementFramework.Types

Public Class KeyAndDictionaryToValuesMultiConverter
    Implements IMultiValueConverter

    Public Function Convert(values As Object(), targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        If values IsNot Nothing Then
            Dim itemTypesBySensor As ReadOnlyItemTypesDictionary = TryCast(values(1), ReadOnlyItemTypesDictionary)
            Dim key As SensorType = TryCast(values(0), SensorType)
            If key IsNot Nothing AndAlso itemTypesBySensor IsNot Nothing Then
                Return itemTypesBySensor.ItemIDictionary(key)
            End If
        End If
        ' When either value is missing or of the wrong type, an empty read-only collection is
        ' returned rather than Nothing, so a bound list shows no items.
        Return New ObjectModel.ReadOnlyCollection(Of ItemType)(New List(Of ItemType))
    End Function

    Public Function ConvertBack(value As Object, targetTypes As Type(), parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotSupportedException
    End Function
End Class
