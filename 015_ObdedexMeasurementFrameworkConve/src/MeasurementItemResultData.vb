Imports System.Globalization
Imports System.Windows.Data
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement

''' <summary>
''' Turns {measurement item, its result data} into the text of the item's value in the standard
''' format, without unit. The data is bound only so that the text follows a changed value.
''' </summary>
Public Class MeasurementItemResultDataToValue
	Implements IMultiValueConverter

	Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
		If values Is Nothing OrElse values.Length = 0 Then Return String.Empty
		Return FormattedText.GetText(TryCast(values(0), MeasurementItem), StandardFormatFactory.StandardFormats, culture, False)
	End Function

	Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
		Throw New NotSupportedException("ConvertBack is not supported.")
	End Function
End Class

''' <summary>
''' Turns {measurement item, its result data} into the unit text that goes with
''' MeasurementItemResultDataToValue.
''' </summary>
Public Class MeasurementItemResultDataToUnit
	Implements IMultiValueConverter

	Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
		If values Is Nothing OrElse values.Length = 0 Then Return String.Empty
		Return FormattedText.GetText(TryCast(values(0), MeasurementItem), StandardFormatFactory.StandardFormats, culture, True)
	End Function

	Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
		Throw New NotSupportedException("ConvertBack is not supported.")
	End Function
End Class
