Imports System.Globalization
Imports System.Windows.Data
Imports Obdedex.MeasurementFramework.Session

''' <summary>
''' Turns a session into the name of its file without folder and extension; a session that was
''' never saved, or anything else, gives an empty string.
''' </summary>
<ValueConversion(GetType(MeasurementSession), GetType(String))>
Public Class FullFileNameToShortFileName
	Implements IValueConverter

	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
		Dim session = TryCast(value, MeasurementSession)
		If session Is Nothing OrElse String.IsNullOrEmpty(session.FileName) Then Return String.Empty
		Dim fileName = CStr(New FilePathToFileNameConverter().Convert(session.FileName, GetType(String), Nothing, culture))
		Return IO.Path.GetFileNameWithoutExtension(fileName)
	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
		Throw New NotSupportedException("ConvertBack is not supported.")
	End Function
End Class
