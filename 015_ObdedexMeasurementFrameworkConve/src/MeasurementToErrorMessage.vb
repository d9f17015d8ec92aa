Imports Obdedex.MeasurementFramework.Measurement
Imports System.Windows.Data
Imports System.Globalization
Imports System.Threading
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Values

''' <summary>
''' Takes a measurement and generates a message if an error occured
''' </summary>
<ValueConversion(GetType(SingleMeasurement), GetType(String))>
Public Class MeasurementToErrorMessage
	Implements IValueConverter


	''' <summary>
	''' Returns the error message of the measurement described by value.
	''' </summary>
	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		If value Is Nothing Then Return ""
		Dim item As MeasurementItem = MeasurementItemFilter.Filter(value, ItemTypes.ErrorMessage)
		If item Is Nothing Then Return ""
		' Always uses the standard formats, whatever the binding parameter is.
		Dim format As Format = StandardFormatFactory.StandardFormats.Format(item)
		' A format without a string representation gives an empty message.
		If Not format.SupportsStringRepresentation Then Return ""
		' Formats with the thread's current culture rather than the culture argument, and
		' returns only the value part without a unit.
		Return format.FormatToStringRepresentation(item, Thread.CurrentThread.CurrentCulture).Value
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotImplementedException()
	End Function

End Class
