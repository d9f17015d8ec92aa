' Shows the time-of-day part of a measurement's StartTime item, the same item
' MeasurementToDateString reads. A Nothing value, a missing StartTime item or a result that is not
' a ValueOfDateTime yields an empty string.
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports System.Windows.Data
Imports System.Globalization

''' <summary>
''' Takes a measurement and generates time text from it
''' </summary>
<ValueConversion(GetType(SingleMeasurement), GetType(String))>
Public Class MeasurementToTimeString
	Implements IValueConverter


	''' <summary>
	''' Returns a string of the measurement time.
	''' </summary>
	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		If value Is Nothing Then Return ""
		Dim ShortTimeNotApplicable As String = String.Empty
		Dim item As MeasurementItem = MeasurementItemFilter.Filter(value, Talbelia.Devices.AccuGold.Definitions.ItemTypes.StartTime)
		If item Is Nothing Then Return ShortTimeNotApplicable
		Dim startTime As ValueOfDateTime = TryCast(item.Result, ValueOfDateTime)
		If startTime Is Nothing Then Return ShortTimeNotApplicable

		' ToShortTimeString uses the current thread culture, not the culture passed to Convert.
		Return startTime.Data.ToShortTimeString
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotImplementedException()
	End Function

End Class
