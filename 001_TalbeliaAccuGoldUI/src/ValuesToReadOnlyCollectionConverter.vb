Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Windows.Data

''' <summary>
''' Hands the values of a multi-binding on as one read-only list in binding order: the parameter
''' of the commands that change a matrix tile's item and add a list column.
''' </summary>
Public Class ValuesToReadOnlyCollectionConverter
    Implements IMultiValueConverter

    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        Return New ReadOnlyCollection(Of Object)(If(values, New Object() {}).ToList())
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
