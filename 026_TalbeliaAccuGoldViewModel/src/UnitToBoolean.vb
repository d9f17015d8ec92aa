' Binding converter that reports whether a bound Shell.Unit matches the unit named in the
' converter parameter. It drives checked state for unit choices.
Option Explicit On
Option Strict On

Imports System.Windows.Data

Public Class UnitToBoolean
    Implements IValueConverter

    Public Function Convert(ByVal Value As Object,
                            ByVal targetType As System.Type,
                            ByVal parameter As Object,
                            ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert


        ' The comparison uses names, so a parameter of "Gray" matches Shell.Unit.Gray. A non-Unit
        ' value or a missing parameter throws.
        If CType(Value, Shell.Unit).ToString() = parameter.ToString() Then
            Return True
        End If

        Return False

    End Function

    Public Function ConvertBack(value As Object,
                                targetType As System.Type,
                                parameter As Object,
                                culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
