Imports System.Globalization
Imports System.Windows.Data
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types

''' <summary>
''' Picks out of a MeasurementItemCollection the item whose triple is the parameter; Nothing when
''' the collection holds none.
''' </summary>
<ValueConversion(GetType(MeasurementItemCollection), GetType(MeasurementItem))>
Public Class MeasurementItemCollectionToMeasurementItem
	Implements IValueConverter

	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		Dim collection = TryCast(value, MeasurementItemCollection)
		' The triple comes from the binding's ConverterParameter; any other parameter type, or
		' none, gives Nothing.
		Dim triple = TryCast(parameter, MeasurementItemIdentifierTriple)
		' Contains is checked first, so an absent triple gives Nothing rather than reaching the
		' indexer.
		If collection Is Nothing OrElse triple Is Nothing OrElse Not collection.Contains(triple) Then Return Nothing
		Return collection(triple)
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		' One-way only: a binding that writes back through this converter gets
		' NotSupportedException.
		Throw New NotSupportedException("ConvertBack is not supported.")
	End Function
End Class
