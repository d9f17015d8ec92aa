' Formats a time in seconds, held as the ValueOfDouble result of a MeasurementItem, as cursor
' text. Convert stores the binding culture in a field that FormatSeconds and
' FormatSecondsToMinutesAndSeconds read, so it must run before them. An exception, a non-double
' result, NaN or infinity each give an empty string.
Imports System.Globalization
Imports System.Windows.Data

<ValueConversion(GetType(Measurement.MeasurementItem), GetType(String))>
Public Class MeasurementItemToTimeCursorFormat
	Implements IValueConverter

	Private _culture As CultureInfo

	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		_culture = culture
		Dim measurementItem = TryCast(value, Measurement.MeasurementItem)
		If measurementItem IsNot Nothing Then
			Try
				Return ConvertToFormattedSeconds(measurementItem)
			Catch ex As Exception
			End Try
		End If
		Return String.Empty
	End Function

	Private Function ConvertToFormattedSeconds(value As Measurement.MeasurementItem) As String
		Dim seconds = GetSeconds(value)
		If IsValidTime(seconds) Then
			Return FormatSeconds(seconds)
		Else
			Return String.Empty
		End If
	End Function

	Private Shared Function GetSeconds(value As Measurement.MeasurementItem) As Double
		Dim valueOfDouble = TryCast(value.Result, Values.ValueOfDouble)
		If valueOfDouble IsNot Nothing Then
			Return valueOfDouble.Data
		Else
			Return Double.NaN
		End If
	End Function

	Private Shared Function IsValidTime(seconds As Double) As Boolean
		Return Not Double.IsNaN(seconds) And
					 Not Double.IsNegativeInfinity(seconds) And
					 Not Double.IsPositiveInfinity(seconds)
	End Function

	Private Function FormatSeconds(seconds As Double) As String
		Dim absSeconds = Math.Abs(seconds)
		' Values below one second are shown in milliseconds and values below a minute in seconds,
		' with separators from the stored culture. For example, 0.25 gives 250.0 ms and 12.5 gives
		' 12.500 s.
		If seconds = 0.0 Then
			Return "0 s"
		ElseIf absSeconds < 1.0 Then
			Return String.Format(_culture, "{0:##,#0.0} ms", seconds * 1000)
		ElseIf absSeconds < 60.0 Then
			Return String.Format(_culture, "{0:##,#0.000} s", seconds)
		Else
			Return FormatSecondsToMinutesAndSeconds(seconds)
		End If
	End Function

	Private Function FormatSecondsToMinutesAndSeconds(seconds As Double) As String
		Dim sign As String = ""
		If seconds < 0.0 Then
			sign = "-"
		End If

		Dim absSeconds = Math.Abs(seconds)

		' For 125.5 s the whole minutes are 125 \ 60 = 2 and the remainder is 5.5, shown as 2m
		' 05.500 s; a negative input gets a leading minus.
		Dim minutes As Long = CLng(Math.Floor(absSeconds)) \ 60
		Dim remainingSeconds As Double = absSeconds - minutes * 60.0

		Return String.Format(_culture, "{0}{1:#0}m {2:##,#00.000} s", sign, minutes, remainingSeconds)
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Return Binding.DoNothing
	End Function
End Class
