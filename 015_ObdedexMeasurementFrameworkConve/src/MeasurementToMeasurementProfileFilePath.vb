' Turns a measurement into the file path of its measurement profile for one-way WPF display. The
' converter picks the measurement's profile-path item and reads its string result. Each missing
' link (no measurement, no item, or a non-string result) yields an empty string, not Nothing.
Imports System.Globalization
Imports System.Windows.Data
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.Devices.AccuGold.Definitions

<ValueConversion(GetType(SingleMeasurement), GetType(String))>
Public Class MeasurementToMeasurementProfileFilePath
    Implements IValueConverter
    Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        If value Is Nothing Then
            Return ""
        End If

        Dim mi As MeasurementItem = MeasurementItemFilter.Filter(value, ItemTypes.MeasurementProfileFilePath)
        If mi Is Nothing Then
            Return ""
        End If
        ' A result of any type other than a string value is treated as absent.
        Dim vos As Values.ValueOfString = TryCast(mi.Result, Values.ValueOfString)
        If vos Is Nothing Then
            Return ""
        End If

        Return vos.Data
    End Function

    Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Writing a path back into a measurement is not supported.
        Throw New NotImplementedException
    End Function
End Class
