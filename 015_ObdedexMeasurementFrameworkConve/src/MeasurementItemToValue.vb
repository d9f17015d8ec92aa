Imports System.Globalization
Imports System.Windows.Data
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement

''' <summary>
''' Turns a measurement item into the text of its value in the standard format, without unit.
''' A value that is no item, or an item whose format gives no text, gives an empty string.
''' </summary>
<ValueConversion(GetType(MeasurementItem), GetType(String))>
Public Class MeasurementItemToValue
	Implements IValueConverter

	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		Return FormattedText.GetText(TryCast(value, MeasurementItem), StandardFormatFactory.StandardFormats, culture, False)
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotSupportedException("ConvertBack is not supported.")
	End Function
End Class

''' <summary>
''' Turns a measurement item into the text of its value in the export format, whose prefixes
''' are fixed (so all values of a column share one scale).
''' </summary>
<ValueConversion(GetType(MeasurementItem), GetType(String))>
Public Class MeasurementItemToFixScaleValue
	Implements IValueConverter

	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		Return FormattedText.GetText(TryCast(value, MeasurementItem), ExportFormatFactory.StandardFormats, culture, False)
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotSupportedException("ConvertBack is not supported.")
	End Function
End Class

''' <summary>
''' Turns a measurement item into the unit text that goes with MeasurementItemToFixScaleValue.
''' </summary>
<ValueConversion(GetType(MeasurementItem), GetType(String))>
Public Class MeasurementItemToFixScaleUnit
	Implements IValueConverter

	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		Return FormattedText.GetText(TryCast(value, MeasurementItem), ExportFormatFactory.StandardFormats, culture, True)
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotSupportedException("ConvertBack is not supported.")
	End Function
End Class

''' <summary>
''' The value or unit text of an item in the format a dictionary gives it.
''' </summary>
Friend NotInheritable Class FormattedText
	Private Sub New()
	End Sub

	Friend Shared Function GetText(item As MeasurementItem, formats As FormatDictionary, culture As CultureInfo, unit As Boolean) As String
		If item Is Nothing Then Return String.Empty
		' A null culture falls back to the current culture, as in the other converters.
		If culture Is Nothing Then culture = CultureInfo.CurrentCulture
		Dim format = formats.Format(item)
		If format Is Nothing OrElse Not format.SupportsStringRepresentation Then Return String.Empty
		Using formatted = format.FormatToStringRepresentation(item, culture)
			Return If(unit, formatted.Unit, formatted.Value)
		End Using
	End Function
End Class
