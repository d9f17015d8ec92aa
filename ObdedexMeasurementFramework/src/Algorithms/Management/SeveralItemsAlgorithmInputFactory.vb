Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms.Management

    ''' <summary>
    ''' One input set of all the values of type T the filter lets through, in the filter's order.
    ''' The result belongs to the first of their items.
    ''' </summary>
    Public Class SeveralItemsAlgorithmInputFactory(Of T As ValueBase)
        Implements IMakeInputs

        Private ReadOnly _filter As IFilterInput

        Public Sub New(filter As IFilterInput)
            _filter = filter
        End Sub

        Public Function MakeInputs(items As IEnumerable(Of MeasurementItem)) As IEnumerable(Of AlgorithmInputs) Implements IMakeInputs.MakeInputs
            Dim selected = _filter.Filter(items).Where(Function(i) TypeOf i.Result Is T).ToList()
            If selected.Count = 0 Then Return New List(Of AlgorithmInputs)
            Return New List(Of AlgorithmInputs) From {New AlgorithmInputs(selected.Select(Function(i) i.Result), selected(0))}
        End Function

    End Class

End Namespace
