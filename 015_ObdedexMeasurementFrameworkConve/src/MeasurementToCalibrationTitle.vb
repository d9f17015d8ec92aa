Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports System.Windows.Data
Imports System.Globalization

''' <summary>
''' Takes a measurement and generates title text from it
''' </summary>
<ValueConversion(GetType(SingleMeasurement), GetType(String))>
Public Class MeasurementToCalibrationTitle
	Implements IValueConverter


	''' <summary>
	''' Returns the calibration title followed by " Calibration" for the measurement described by value.
	''' </summary>
	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		' A null value, a missing CalibrationTitle item or a non-string result each yield an
		' empty string, never a partial title.
		If value Is Nothing Then Return ""
		Dim item As MeasurementItem = MeasurementItemFilter.Filter(value, Talbelia.Devices.AccuGold.Definitions.ItemTypes.CalibrationTitle)
		If item Is Nothing Then Return ""
		Dim calibrationTitle As ValueOfString = TryCast(item.Result, ValueOfString)
		If calibrationTitle Is Nothing Then Return ""
		' A result of "Dose" displays as "Dose Calibration".
		Return calibrationTitle.Data & " Calibration"
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotImplementedException()
	End Function

End Class
