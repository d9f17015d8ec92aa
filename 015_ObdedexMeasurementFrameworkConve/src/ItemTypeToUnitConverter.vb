' Looks up the display unit for an ItemType so a view can show it without a real measurement.
' Convert finds the item type's standard value definition and wraps its first tuple element in a
' throwaway MeasurementItem. It then asks the FormatDictionary passed as the binding parameter for
' that item's format and returns only the Unit part of the formatted result. Every failure path
' returns an empty string, and a missing definition or format also logs a warning.
Imports System.Globalization
Imports System.Windows.Data
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Public Class ItemTypeToUnitConverter
	Implements IValueConverter

	Private Shared ReadOnly _log As New Logger(GetType(ItemTypeToUnitConverter).FullName)


	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		Dim unitString As String = String.Empty

		Dim itemType As ItemType = TryCast(value, ItemType)
		If itemType Is Nothing Then
			Return unitString
		End If
		If culture Is Nothing Then
			culture = CultureInfo.CurrentCulture
		End If

		' The key is checked before indexing so an item type without a standard definition is
		' logged instead of throwing.
		If ItemTypeUnitAndValueDefinitionDictionary.Standard.ContainsKey(itemType) Then
			' Create and use a dummy measurement item to get the new format.
			Dim entry = ItemTypeUnitAndValueDefinitionDictionary.Standard(itemType)
			' The sensor and device parts of the identifier are fixed; only the item type comes
			' from the input.
			Dim dummyMeasurementItem As MeasurementItem = New MeasurementItem(entry.Item1, New MeasurementItemIdentifierTriple(itemType, StandardSensorTypes.EmptySensor, DeviceTypes.AccuGoldUsbDevice))
			Dim format = GetFormat(dummyMeasurementItem, parameter)
			If format IsNot Nothing Then
				unitString = format.FormatToStringRepresentation(dummyMeasurementItem, culture).Unit
			Else
				_log.Log(LogLevel.Warning, $"ItemTypeToUnitConverter: No format found for ItemType {itemType.LabelResource.Label}")
			End If
		Else
			_log.Log(LogLevel.Warning, $"ItemTypeToUnitConverter: No value definition found for ItemType {itemType.LabelResource.Label}")
		End If

		Return unitString
	End Function

	Private Shared Function GetFormat(measurementItem As MeasurementItem, parameter As Object) As Format
		Dim format As Format = Nothing
		Dim formatDict = TryCast(parameter, FormatDictionary)
		If formatDict IsNot Nothing Then
			format = formatDict.Format(measurementItem)
		End If
		Return format
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotSupportedException("ConvertBack is not supported.")
	End Function
End Class
