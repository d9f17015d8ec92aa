' Reads the hierarchical index string stored in a MeasurementItemCollection for display. Convert
' takes the first item of type MeasurementHierarchicalIndex and returns its string data. It
' returns "-1" when the value is not a collection, when no such item exists, or when the item's
' result is not a ValueOfString.
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports System.Windows.Data
Imports System.Globalization

''' <summary>
''' Converts a MeasurementItemCollection to a hierarchical index string.
''' </summary>
<ValueConversion(GetType(MeasurementItemCollection), GetType(String))>
Public Class MeasurementItemCollectionToHierarchicalIndexConverter
	Implements IValueConverter

	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		Dim hierarchicalIndex As String = "-1"

		If value IsNot Nothing Then
			Dim measurementItemCollection As MeasurementItemCollection = TryCast(value, MeasurementItemCollection)

			If measurementItemCollection IsNot Nothing Then
				' FirstOrDefault keeps only the first match when several exist and yields Nothing
				' when none do.
				Dim hierarchicalIndexItem = measurementItemCollection.Items(StandardItemTypes.MeasurementHierarchicalIndex).FirstOrDefault
				If hierarchicalIndexItem IsNot Nothing Then
					Dim valueOfString = TryCast(hierarchicalIndexItem.Result, ValueOfString)
					If valueOfString IsNot Nothing Then
						hierarchicalIndex = valueOfString.Data
					End If
				End If
			End If
		End If

		Return hierarchicalIndex
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotImplementedException()
	End Function

End Class
