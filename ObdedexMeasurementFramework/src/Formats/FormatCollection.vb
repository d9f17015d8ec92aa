Imports Obdedex.MeasurementFramework.Measurement

Namespace Formats

    ''' <summary>
    ''' Gives the format an item is shown with, or Nothing where it is not shown.
    ''' </summary>
    Public MustInherit Class FormatCollection

        Public MustOverride Function GetFormat(item As MeasurementItem) As Format

    End Class

    ''' <summary>
    ''' The formats of a dictionary that draw in a graph: those of waves and time intervals.
    ''' </summary>
    Public Class FormatCollectionForGraphRepresentations
        Inherits FormatCollection

        Private ReadOnly _formats As FormatDictionary

        Public Sub New(formats As FormatDictionary)
            _formats = formats
        End Sub

        Public Overrides Function GetFormat(item As MeasurementItem) As Format
            Dim format = _formats.Format(item)
            If TypeOf format Is FormatForValueOfWave OrElse TypeOf format Is FormatForValueOfTimeInterval Then Return format
            Return Nothing
        End Function

    End Class

End Namespace
