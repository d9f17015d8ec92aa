Imports System.Globalization
Imports System.Windows.Data
Imports Talbelia.AccuGold.ViewModel

''' <summary>
''' True when the bound connection interface is the one the parameter names; checking an option
''' selects that interface.
''' </summary>
Public Class ConnectionInterfaceToBooleanConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Return value IsNot Nothing AndAlso value.ToString() = CStr(parameter)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        If CBool(value) Then Return [Enum].Parse(GetType(ConnectionInterfaceType), CStr(parameter))
        Return Binding.DoNothing
    End Function
End Class
