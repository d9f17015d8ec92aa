' Passes all bound values on as one List(Of Object), keeping their order.
Imports System.Windows.Data
Imports System.Globalization

''' <summary>
''' Combines multiple values in a list
''' </summary>
Public Class MultiValueConverter
	Implements IMultiValueConverter


	Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
		' A Nothing array gives an empty list, so consumers never receive Nothing.
		If values Is Nothing Then Return New System.Collections.Generic.List(Of Object)
		Return values.ToList()
	End Function


	Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
		Throw New NotSupportedException()
	End Function

End Class
