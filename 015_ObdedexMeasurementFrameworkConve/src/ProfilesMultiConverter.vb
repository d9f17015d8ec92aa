' Packs a ViewingProfile and a ListBox from a multi-binding into one Tuple, which downstream code
' receives as a single value.
Imports System.Windows.Data
Imports Obdedex.MeasurementFramework.Profiles
Imports System.Windows.Controls
Imports System.Globalization

''' <summary>
''' Combines the parameter list by turning it into one parameter (a Tuple).
''' </summary>
Public Class ProfilesMultiConverter
	Implements IMultiValueConverter


	Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
		' Exactly two values are needed, in that order. Any other count or type yields a Tuple of
		' two Nothings rather than Nothing, so the receiver always gets a Tuple.
		If values IsNot Nothing AndAlso values.Count = 2 Then
			Dim viewingProfile = TryCast(values(0), ViewingProfile)
			Dim listbox = TryCast(values(1), ListBox)
			If viewingProfile IsNot Nothing AndAlso listbox IsNot Nothing Then
				Return New Tuple(Of ViewingProfile, ListBox)(viewingProfile, listbox)
			End If

		End If
		Return New Tuple(Of ViewingProfile, ListBox)(Nothing, Nothing)
	End Function

	Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
		Throw New NotSupportedException()
	End Function
End Class
