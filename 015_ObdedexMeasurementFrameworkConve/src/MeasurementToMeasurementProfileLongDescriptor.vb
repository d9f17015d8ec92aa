Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports System.Windows.Data
Imports System.Globalization

''' <summary>
''' Takes a measurement and generates a long profile description from it
''' </summary>
<ValueConversion(GetType(SingleMeasurement), GetType(String))>
Public Class MeasurementToMeasurementProfileLongDescriptor
	Implements IValueConverter


	''' <summary>
	''' Returns the long library profile label of the measurement.
	''' </summary>
	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		' A null value, a missing LibraryProfileLabelLong item or a non-string result each
		' yield an empty string. Unlike the short descriptor, there is no fallback to the
		' profile name or the file path.
		If value Is Nothing Then Return ""
		Dim item As MeasurementItem = MeasurementItemFilter.Filter(value, Talbelia.Devices.AccuGold.Definitions.ItemTypes.LibraryProfileLabelLong)
		If item Is Nothing Then Return ""
		Dim profileLabel As ValueOfString = TryCast(item.Result, ValueOfString)
		If profileLabel Is Nothing Then Return ""
		Return profileLabel.Data
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotImplementedException()
	End Function

End Class
