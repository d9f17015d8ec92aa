Imports System.Globalization
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values

Namespace Session

    ''' <summary>
    ''' The measurements as a table of texts: one row per measurement, one column per triple, with
    ''' an optional header row of the item type labels (and units). A missing item gives an empty
    ''' cell.
    ''' </summary>
    Public Class SessionToStringTable

        ''' <summary>
        ''' Enumerated once per triple for the header units and once more for the rows, so a lazy
        ''' sequence runs several times.
        ''' </summary>
        Private ReadOnly _measurements As IEnumerable(Of SingleMeasurement)
        ''' <summary>
        ''' The order of the triples is the column order.
        ''' </summary>
        Private ReadOnly _triples As List(Of MeasurementItemIdentifierTriple)

        Public Sub New(measurements As IEnumerable(Of SingleMeasurement), triples As List(Of MeasurementItemIdentifierTriple))
            _measurements = measurements
            _triples = triples
        End Sub

        ''' <summary>
        ''' Every row, the header included, has exactly one cell per triple, so the columns line up.
        ''' </summary>
        Public Function Convert(includeHeader As Boolean, culture As CultureInfo) As Collection(Of Collection(Of String))
            Dim table As New Collection(Of Collection(Of String))
            If includeHeader Then
                table.Add(New Collection(Of String)(_triples.Select(Function(t) HeaderOf(t)).ToList()))
            End If
            For Each m In _measurements
                table.Add(New Collection(Of String)(_triples.Select(Function(t) CellOf(m, t, culture)).ToList()))
            Next
            Return table
        End Function

        Private Function HeaderOf(triple As MeasurementItemIdentifierTriple) As String
            ' Without a label resource the item type's Id stands in as the label.
            Dim label = If(triple.ItemType.LabelResource Is Nothing, triple.ItemType.Id.ToString(), triple.ItemType.LabelResource.Label)
            ' The unit comes from the first measurement that has the triple and whose result has a
            ' non-empty unit symbol; label "Speed" with symbol "km/h" gives "Speed [km/h]", and
            ' with no such measurement the header is the bare label.
            Dim unit = _measurements.Where(Function(m) m.MeasurementItemCollection.Contains(triple)).
                Select(Function(m) TryCast(m.MeasurementItemCollection(triple).Result, IHaveAUnit)).
                FirstOrDefault(Function(v) v IsNot Nothing AndAlso v.Unit IsNot Nothing AndAlso Not String.IsNullOrEmpty(v.Unit.Symbol))
            Return If(unit Is Nothing, label, $"{label} [{unit.Unit.Symbol}]")
        End Function

        Private Shared Function CellOf(measurement As SingleMeasurement, triple As MeasurementItemIdentifierTriple, culture As CultureInfo) As String
            ' A Nothing measurement yields a row of empty cells.
            If measurement Is Nothing OrElse Not measurement.MeasurementItemCollection.Contains(triple) Then Return String.Empty
            Dim data = measurement.MeasurementItemCollection(triple).Result.Data
            If data Is Nothing Then Return String.Empty
            ' A Nothing value and a Double NaN both show as an empty cell, the same as a missing
            ' item.
            If TypeOf data Is Double AndAlso Double.IsNaN(CDbl(data)) Then Return String.Empty
            Dim formattable = TryCast(data, IFormattable)
            ' Formattable values use the default format in the given culture, so 1.5 becomes "1,5"
            ' under German culture; other values use ToString.
            Return If(formattable Is Nothing, data.ToString(), formattable.ToString(Nothing, culture))
        End Function

    End Class

End Namespace
