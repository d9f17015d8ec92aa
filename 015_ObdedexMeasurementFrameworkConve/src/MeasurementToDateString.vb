' Shows the date part of a measurement's StartTime item. The item is found with
' MeasurementItemFilter and must hold a ValueOfDateTime. A Nothing value, a missing item or
' another result type gives an empty string.
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports System.Windows.Data
Imports System.Globalization

''' <summary>
''' Takes a measurement and generates date text from it
''' </summary>
<ValueConversion(GetType(SingleMeasurement), GetType(String))>
Public Class MeasurementToDateString
	Implements IValueConverter


	''' <summary>
	''' Returns a string of the measurement date.
	''' </summary>
	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		If value Is Nothing Then Return ""
		Dim item As MeasurementItem = MeasurementItemFilter.Filter(value, Talbelia.Devices.AccuGold.Definitions.ItemTypes.StartTime)
		If item Is Nothing Then Return ""
		Dim startTime As ValueOfDateTime = TryCast(item.Result, ValueOfDateTime)
		If startTime Is Nothing Then Return ""

		' ToShortDateString formats with the current thread culture; the culture argument of
		' Convert is not used.
		Return startTime.Data.ToShortDateString()
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotImplementedException()
	End Function

End Class
