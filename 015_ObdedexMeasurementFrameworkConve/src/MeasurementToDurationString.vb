Imports Obdedex.MeasurementFramework.Measurement
Imports System.Windows.Data
Imports System.Globalization
Imports Talbelia.Devices.AccuGold.Definitions
Imports Obdedex.MeasurementFramework.Formats

''' <summary>
''' Takes a measurement and generates duration text from it
''' </summary>
<ValueConversion(GetType(SingleMeasurement), GetType(String))>
Public Class MeasurementToDurationString
	Implements IValueConverter


	''' <summary>
	''' Returns the duration with its unit for the measurement described by value.
	''' </summary>
	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		' A null value or a missing Duration item yields an empty string.
		If value Is Nothing Then Return ""
		Dim item As MeasurementItem = MeasurementItemFilter.Filter(value, ItemTypes.Duration)
		If item Is Nothing Then Return ""
		' Delegates to TrimmedResultDataToValueAndUnit with the standard formats, so line
		' breaks and tabs become spaces. An item that cannot be formatted gives an empty
		' string.
		Return (New TrimmedResultDataToValueAndUnit().Convert(New Object() {item}, Nothing, StandardFormatFactory.StandardFormats, culture)).ToString

	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotImplementedException()
	End Function

End Class
