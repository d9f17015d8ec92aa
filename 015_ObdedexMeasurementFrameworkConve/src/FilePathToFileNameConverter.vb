Imports System.Globalization
Imports System.Windows.Data

''' <summary>
''' Turns a file path into its file name with extension ("C:\a\b.txt" gives "b.txt"); anything
''' that is no string gives an empty string.
''' </summary>
<ValueConversion(GetType(String), GetType(String))>
Public Class FilePathToFileNameConverter
	Implements IValueConverter

	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		Dim path = TryCast(value, String)
		If String.IsNullOrEmpty(path) Then Return String.Empty
		' The stored paths are Windows paths; both separators end a folder name.
		Return path.Substring(path.LastIndexOfAny({"\"c, "/"c}) + 1)
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotSupportedException("ConvertBack is not supported.")
	End Function
End Class
