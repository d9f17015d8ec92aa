' Adapts a TrimmedResultDataConverter, which is a multi-value converter, to a single-value binding
' over a MeasurementItemCollection. The binding parameter must be a
' MeasurementItemIdentifierTriple that picks one item. That item is passed as the only element of
' the values array, together with the parameter fixed at construction, which
' TrimmedResultDataConverter reads as a FormatDictionary.
Imports System.Windows.Data
Imports System.Globalization
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Measurement

Public Class MeasurementToTrimmedResultDataConverter
	Implements IValueConverter

	Private _trimmedResultDataConverter As TrimmedResultDataConverter
	Private _trimmedResultDataConverterParameter As Object

	Public Sub New(trimmedResultDataConverter As TrimmedResultDataConverter,
				   trimmedResultDataConverterParameter As Object)

		_trimmedResultDataConverter = trimmedResultDataConverter
		_trimmedResultDataConverterParameter = trimmedResultDataConverterParameter

	End Sub

	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		Dim trimmedResultDataString As String = String.Empty

		Try
			If value IsNot Nothing AndAlso
				parameter IsNot Nothing Then

				Dim measurementItemCollection As MeasurementItemCollection = TryCast(value, MeasurementItemCollection)
				Dim measurementItemIdentifier As MeasurementItemIdentifierTriple = TryCast(parameter, MeasurementItemIdentifierTriple)

				' Contains is checked first so a missing identifier returns an empty string
				' instead of reaching the indexer.
				If measurementItemCollection IsNot Nothing AndAlso
					measurementItemIdentifier IsNot Nothing AndAlso
					measurementItemCollection.Contains(measurementItemIdentifier) Then

					Dim measurementItem As MeasurementItem = measurementItemCollection.Item(measurementItemIdentifier)

					' Any exception from the lookup or the wrapped converter is swallowed and
					' leaves the empty string.
					trimmedResultDataString = CStr(_trimmedResultDataConverter.Convert(New Object() {measurementItem},
																   Nothing,
																   _trimmedResultDataConverterParameter,
																   culture))

				End If
			End If
		Catch ex As Exception

		End Try

		Return trimmedResultDataString
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotImplementedException()
	End Function
End Class
