Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms.Management

    ''' <summary>
    ''' One input set per wave the filter lets through: the wave alone.
    ''' </summary>
    Public Class WaveAlgorithmInputFactory
        Implements IMakeInputs

        Private ReadOnly _filter As IFilterInput

        Public Sub New(filter As IFilterInput)
            _filter = filter
        End Sub

        Public Function MakeInputs(items As IEnumerable(Of MeasurementItem)) As IEnumerable(Of AlgorithmInputs) Implements IMakeInputs.MakeInputs
            ' Items whose result is not a ValueOfWave are dropped, so a filter output without
            ' waves yields an empty list; each kept item is both the only input value and the
            ' source item whose device the result item takes.
            Return _filter.Filter(items).Where(Function(i) TypeOf i.Result Is ValueOfWave) _
                          .Select(Function(i) New AlgorithmInputs({i.Result}, i)).ToList()
        End Function

    End Class

End Namespace
