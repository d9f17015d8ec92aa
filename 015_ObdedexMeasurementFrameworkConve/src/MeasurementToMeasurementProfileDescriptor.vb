' Picks one text that names the profile a measurement used. Convert tries three string items in a
' fixed order and returns the first one found, with ExtractStringValue doing each lookup through
' MeasurementItemFilter. If none of the three is present the result is an empty string.
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports System.Windows.Data
Imports System.Globalization
Imports Talbelia.Devices.AccuGold.Definitions

''' <summary>
''' Takes a measurement and generates a profile description from it
''' </summary>
<ValueConversion(GetType(SingleMeasurement), GetType(String))>
Public Class MeasurementToMeasurementProfileDescriptor
	Implements IValueConverter


	''' <summary>
	''' Returns the library profile label, the profile name or the profile file name of the measurement.
	''' </summary>
	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		Dim profileNotApplicable As String = String.Empty
		If value Is Nothing Then Return profileNotApplicable

		' The order is library profile label, then profile name, then the file name taken from the
		' profile file path. An empty label still wins, because only Nothing falls through to the
		' next source.
		Dim libraryProfileLabel As ValueOfString = ExtractStringValue(value, ItemTypes.LibraryProfileLabel)
		If libraryProfileLabel IsNot Nothing Then Return libraryProfileLabel.Data

		Dim profileName As ValueOfString = ExtractStringValue(value, ItemTypes.MeasurementProfileName)
		If profileName IsNot Nothing Then Return profileName.Data

		Dim profileFilePath As ValueOfString = ExtractStringValue(value, ItemTypes.MeasurementProfileFilePath)
		Dim filePathToFileNameConverter As New FilePathToFileNameConverter()
		If profileFilePath IsNot Nothing Then
			Return filePathToFileNameConverter.Convert(profileFilePath.Data, Nothing, Nothing, Nothing)
		End If

		Return profileNotApplicable
	End Function

	''' <summary>
	''' Returns Nothing both when the item is missing and when its result is not a ValueOfString, so
	''' Convert treats the two cases alike.
	''' </summary>
	Private Function ExtractStringValue(measurement As Object, itemType As ItemType) As ValueOfString
		Dim item As MeasurementItem = MeasurementItemFilter.Filter(measurement, itemType)
		If item Is Nothing Then Return Nothing
		Return TryCast(item.Result, ValueOfString)
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotImplementedException()
	End Function

End Class
