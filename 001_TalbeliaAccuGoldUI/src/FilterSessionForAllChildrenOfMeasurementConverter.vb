Imports System.Globalization
Imports System.Windows.Data
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Session

''' <summary>
''' Filters a session (value) down to its measurements from the first up to and including the
''' measurement given as parameter, in session order. QuickList scrolls the last of them into
''' view. Anything else, or a measurement that is not in the session, gives an empty list.
''' </summary>
Public Class FilterSessionForAllChildrenOfMeasurementConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim session = TryCast(value, MeasurementSession)
        Dim measurement = TryCast(parameter, SingleMeasurement)
        If session Is Nothing OrElse measurement Is Nothing Then Return New List(Of SingleMeasurement)()

        Dim measurements = session.Measurements.ToList()
        Dim index = measurements.IndexOf(measurement)
        Return measurements.Take(index + 1).ToList()
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
