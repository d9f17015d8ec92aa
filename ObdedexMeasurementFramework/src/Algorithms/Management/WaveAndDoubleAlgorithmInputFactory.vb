Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms.Management

    ''' <summary>
    ''' One input set of a wave and a number (e.g. a dose rate wave and the total dose).
    ''' </summary>
    Public Class WaveAndDoubleAlgorithmInputFactory
        Implements IMakeInputs

        Private ReadOnly _waveFilter As IFilterInput
        Private ReadOnly _doubleFilter As IFilterInput

        Public Sub New(waveFilter As IFilterInput, doubleFilter As IFilterInput)
            _waveFilter = waveFilter
            _doubleFilter = doubleFilter
        End Sub

        Public Function MakeInputs(items As IEnumerable(Of MeasurementItem)) As IEnumerable(Of AlgorithmInputs) Implements IMakeInputs.MakeInputs
            ' Only the first item of each filter with the right result type counts, and later
            ' waves or numbers are ignored, so this factory yields at most one input set.
            Dim wave = _waveFilter.Filter(items).FirstOrDefault(Function(i) TypeOf i.Result Is ValueOfWave)
            Dim number = _doubleFilter.Filter(items).FirstOrDefault(Function(i) TypeOf i.Result Is ValueOfDouble)
            ' If either input is missing, an empty list is returned, so
            ' MeasurementItemFromAlgorithmFactory makes no result item rather than calling the
            ' algorithm with a gap.
            If wave Is Nothing OrElse number Is Nothing Then Return New List(Of AlgorithmInputs)
            Return New List(Of AlgorithmInputs) From {New AlgorithmInputs({wave.Result, number.Result}, wave)}
        End Function

    End Class

End Namespace
