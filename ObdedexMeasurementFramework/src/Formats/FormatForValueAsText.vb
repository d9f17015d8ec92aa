Imports System.Globalization
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Formats
    ''' <summary>
    ''' The format of values that are no numbers (text, flags, dates, sensors ...): the value as
    ''' text in the culture given, a sensor by its label, no unit.
    ''' </summary>
    Friend Class FormatForValueAsText
        Inherits Format

        Public Overrides ReadOnly Property SupportsStringRepresentation As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides Function FormatToStringRepresentation(item As MeasurementItem, culture As CultureInfo) As FormattedMeasurementItemForStringRepresentation
            If culture Is Nothing Then culture = CultureInfo.CurrentCulture
            Dim data As Object = If(item.Result Is Nothing, Nothing, item.Result.Data)
            Dim text As String
            If data Is Nothing Then
                text = String.Empty
            ElseIf TypeOf data Is AbstractType Then
                text = DirectCast(data, AbstractType).LabelResource.Label
            ElseIf TypeOf data Is IFormattable Then
                text = DirectCast(data, IFormattable).ToString(Nothing, culture)
            Else
                text = data.ToString()
            End If
            Return New FormattedMeasurementItemForStringRepresentation(item, Me, text, String.Empty)
        End Function
    End Class
End Namespace
