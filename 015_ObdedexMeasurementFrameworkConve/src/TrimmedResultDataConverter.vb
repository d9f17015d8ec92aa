Imports System.Windows.Data
Imports System.Globalization
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement

''' <summary>
''' Takes the result data of a measurement item and trims the string
''' representation (removes newlines/tabs)
''' if the include unit property is set, the unit is assembled with the result string
''' </summary>
Public Class TrimmedResultDataConverter
	Implements IMultiValueConverter

	''' <summary>
	''' Replaces line breaks and tabs, and separates the value from the unit.
	''' </summary>
	Private Const UnitAndValueDelimiter As String = " "

	Private _includeUnit As Boolean


	''' <summary>
	''' Returns a string with or without unit assembled to the result string
	''' </summary>
	Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert

		Dim formattedResultString As String = String.Empty

		Dim item As MeasurementItem = GetMeasurementItem(values)

		If item IsNot Nothing Then
			Dim format = GetFormat(parameter, item)
			If format IsNot Nothing AndAlso format.SupportsStringRepresentation Then
				formattedResultString = GetFormattedResult(item, format, culture)
			End If
		End If

		' Trimming runs over the assembled text, so breaks inside the value or unit also
		' become spaces. A missing item or usable format gives an empty string.
		Return Trim(formattedResultString)

	End Function

	Private Function GetMeasurementItem(values() As Object) As MeasurementItem
		Dim item As MeasurementItem = Nothing
		' Only the first bound value is read; any further values are ignored.
		If values IsNot Nothing AndAlso values.Count > 0 Then
			item = TryCast(values(0), MeasurementItem)
		End If

		Return item
	End Function

	Private Function GetFormat(parameter As Object, item As MeasurementItem) As Format
		Dim format As Format = Nothing
		' A parameter that is not a FormatDictionary gives no format, so the result is empty.
		Dim formatDictionary As FormatDictionary = TryCast(parameter, FormatDictionary)
		If formatDictionary IsNot Nothing Then
			format = formatDictionary.Format(item)
		End If

		Return format
	End Function

	Private Function GetFormattedResult(item As MeasurementItem, format As Format, culture As CultureInfo) As String
		Dim formattedResultString As String = String.Empty

		' Without IncludeUnit, which defaults to False, only the value is returned.
		If _includeUnit Then
			formattedResultString = FormatToValueAndUnit(item, format, culture)
		Else
			formattedResultString = FormatToValue(item, format, culture)
		End If

		Return formattedResultString
	End Function

	Private Shared Function FormatToValue(item As MeasurementItem, format As Format, culture As CultureInfo) As String
		' The formatted item is disposed once its value has been read.
		Using formattedItem As FormattedMeasurementItemForStringRepresentation = format.FormatToStringRepresentation(item, culture)
			Return formattedItem.Value
		End Using
	End Function

	Private Shared Function Trim(text As String) As String
		' CrLf is replaced before Cr and Lf, so one Windows line break becomes one space
		' rather than two. For example, "1.2" CrLf "mGy" becomes "1.2 mGy".
		text = text.Replace(ControlChars.CrLf, UnitAndValueDelimiter)
		text = text.Replace(ControlChars.Cr, UnitAndValueDelimiter)
		text = text.Replace(ControlChars.Lf, UnitAndValueDelimiter)
		text = text.Replace(ControlChars.Tab, UnitAndValueDelimiter)
		Return text.Trim()
	End Function

	''' <summary>
	''' Returns a string with the unit assembled to the result string
	''' </summary>
	Private Shared Function FormatToValueAndUnit(item As MeasurementItem, format As Format, culture As CultureInfo) As String
		Using formattedItem As FormattedMeasurementItemForStringRepresentation = format.FormatToStringRepresentation(item, culture)
			Dim valueString As String = formattedItem.Value
			Dim unitString As String = formattedItem.Unit

			Return valueString & UnitAndValueDelimiter & unitString
		End Using
	End Function

	''' <summary>
	''' Returns whether the unit should be added to the result string
	''' </summary>
	Public Property IncludeUnit As Boolean
		Get
			Return _includeUnit
		End Get
		Set(value As Boolean)
			_includeUnit = value
		End Set
	End Property

	Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
		Throw New NotSupportedException("ConvertBack is not supported.")
	End Function

End Class
