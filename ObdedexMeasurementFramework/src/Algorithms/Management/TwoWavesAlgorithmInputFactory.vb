Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values

Namespace Algorithms.Management

    ''' <summary>
    ''' One input set of two waves, the nominator and the denominator of a ratio, with the prefix the
    ''' denominator is taken in (if any). The result belongs to the nominator's sensor.
    ''' </summary>
    Public Class TwoWavesAlgorithmInputFactory
        Implements IMakeInputs

        Private ReadOnly _nominatorFilter As IFilterInput
        Private ReadOnly _denominatorFilter As IFilterInput
        Private ReadOnly _prefixForDenominator As Prefix

        Public Sub New(nominatorFilter As IFilterInput, denominatorFilter As IFilterInput, Optional prefixForDenominator As Prefix = Nothing)
            _nominatorFilter = nominatorFilter
            _denominatorFilter = denominatorFilter
            _prefixForDenominator = prefixForDenominator
        End Sub

        Public Function MakeInputs(items As IEnumerable(Of MeasurementItem)) As IEnumerable(Of AlgorithmInputs) Implements IMakeInputs.MakeInputs
            Dim nominator = _nominatorFilter.Filter(items).FirstOrDefault(Function(i) TypeOf i.Result Is ValueOfWave)
            Dim denominator = _denominatorFilter.Filter(items).FirstOrDefault(Function(i) TypeOf i.Result Is ValueOfWave)
            If nominator Is Nothing OrElse denominator Is Nothing Then Return New List(Of AlgorithmInputs)
            Return New List(Of AlgorithmInputs) From {New AlgorithmInputs({nominator.Result, denominator.Result}, nominator, Nothing, TryCast(_prefixForDenominator, SIMetricPrefix))}
        End Function

    End Class

End Namespace
