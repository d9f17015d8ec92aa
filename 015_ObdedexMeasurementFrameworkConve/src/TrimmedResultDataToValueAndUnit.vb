' Turns a MeasurementItem into one line of value and unit text. Convert takes the item from the
' first bound value and its format from the FormatDictionary given as the parameter. Only a format
' that supports string representation reaches AssembleValueAndUnit; every other case returns an
' empty string.
Imports System.Globalization
Imports System.Windows.Data
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement

''' <summary>
''' Takes the result data of a measurement item and assembles the value
''' and the unit into one string without newlines/tabs
''' </summary>
Public Class TrimmedResultDataToValueAndUnit
	Implements IMultiValueConverter

	Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
		If values IsNot Nothing AndAlso
			values.Count > 0 Then

			Dim item As MeasurementItem = TryCast(values(0), MeasurementItem)
			If item IsNot Nothing Then
				Dim formatDictionary As FormatDictionary = TryCast(parameter, FormatDictionary)
				If formatDictionary IsNot Nothing Then
					Dim format = formatDictionary.Format(item)
					If format IsNot Nothing AndAlso
						format.SupportsStringRepresentation Then
						Return AssembleValueAndUnit(item, format, culture)
					End If
				End If
			End If
		End If
		Return String.Empty
	End Function

	''' <summary>
	''' Returns a string with the unit assembled to the result string
	''' </summary>
	Private Shared Function AssembleValueAndUnit(item As MeasurementItem,
									   format As Format,
									   culture As CultureInfo)
		' A Nothing culture falls back to the current culture before formatting.
		If culture Is Nothing Then
			culture = CultureInfo.CurrentCulture
		End If
		' Value and unit are read before the Using block disposes the formatted item.
		Using formattedItem As FormattedMeasurementItemForStringRepresentation = format.FormatToStringRepresentation(item, culture)
			Dim valueString As String = formattedItem.Value
			Dim unitString As String = formattedItem.Unit

			Dim fullResultString As String = valueString & " " & unitString
			' CrLf is replaced before Cr and Lf so a Windows line break becomes one space, not
			' two. For value 12.3 and unit mGy the result is 12.3 mGy, and surrounding spaces are
			' not trimmed.
			fullResultString = fullResultString.Replace(ControlChars.CrLf, " ")
			fullResultString = fullResultString.Replace(ControlChars.Cr, " ")
			fullResultString = fullResultString.Replace(ControlChars.Lf, " ")
			fullResultString = fullResultString.Replace(ControlChars.Tab, " ")
			Return fullResultString

		End Using

	End Function

	Public Function ConvertBack(value As Object,
								targetTypes() As Type,
								parameter As Object,
								culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
		Throw New NotSupportedException("ConvertBack is not supported.")
	End Function

End Class
