Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Sequences
Public Class GetFirstCachedMeasurementSequence
    Implements ICanBeExecutedWithResult(Of IdTupleDictionary)

    Private Const ResultsToken As String = "Results"
    Private Const NuggetRawIdToken As String = "DgId"

    Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)
    Private ReadOnly _getCachedWaveSequence As ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary)

    Public Sub New(commands As Dictionary(Of Type, IExecuteACommand), getCachedWaveSequence As ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary))
        _commands = commands
        _getCachedWaveSequence = getCachedWaveSequence
    End Sub

    Public Function Execute() As IdTupleDictionary Implements ICanBeExecutedWithResult(Of IdTupleDictionary).Execute
        ' The reply must contain "Results", and that must hold "DgId" convertible to Long.
        Dim results = CType(TryCast(_commands(GetType(IGetTheFirstMeasurement)), IGetTheFirstMeasurement).Execute()(ResultsToken), IdTupleDictionary)
        Dim nuggetRawId = CType(results(NuggetRawIdToken), Long)
        ' The measurement is deleted before its waves are fetched. A failing fetch therefore
        ' leaves it already removed.
        TryCast(_commands(GetType(IDeleteAMeasurement)), IDeleteAMeasurement).Execute(nuggetRawId)
        Dim waveResults = _getCachedWaveSequence.Execute(nuggetRawId)
        MergeResults(results, waveResults)
        Return results
    End Function

    ''' <summary>
    ''' Mutates results in place. On a key clash the measurement value wins, and wave entries only
    ''' fill keys that are absent.
    ''' </summary>
    Private Shared Sub MergeResults(results As IdTupleDictionary, waveResults As IdTupleDictionary)
        For Each waveTupleKey In waveResults
            If Not results.ContainsKey(waveTupleKey.Key) Then
                results.Add(waveTupleKey.Key, waveTupleKey.Value)
            End If
        Next
    End Sub

End Class
End Namespace
