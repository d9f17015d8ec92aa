' Reads the first cached measurement, fetches its waves through the injected wave sequence using
' the id stored under "DgId", deletes the measurement, and returns the measurement's results
' enriched with the wave entries. Because commands are looked up by interface type, the dictionary
' must hold entries for IGetTheFirstMeasurement and IDeleteAMeasurement.
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Sequences
Public Class GetFirstCachedMeasurementSequence
    Implements ICanBeExecutedWithResult(Of IdTupleDictionary)

    ''' <summary>
    ''' These are the reply keys: the results sub-dictionary and the measurement id inside it.
    ''' </summary>
    Private Const ResultsToken As String = "Results"
    Private Const NuggetRawIdToken As String = "DgId"

    Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)
    Private ReadOnly _getCachedWaveSequence As ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary)

    Public Sub New(commands As Dictionary(Of Type, IExecuteACommand), getCachedWaveSequence As ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary))
        _commands = commands
        _getCachedWaveSequence = getCachedWaveSequence
    End Sub

    Public Function Execute() As IdTupleDictionary Implements ICanBeExecutedWithResult(Of IdTupleDictionary).Execute
        ' The command reply is a dictionary whose "Results" entry is cast to IdTupleDictionary. A
        ' missing entry throws KeyNotFoundException.
        Dim results = CType(TryCast(_commands(GetType(IGetTheFirstMeasurement)), IGetTheFirstMeasurement).Execute()(ResultsToken), IdTupleDictionary)
        Dim nuggetRawId = CType(results(NuggetRawIdToken), Long)
        ' The measurement is deleted only after its waves are fetched. A failing fetch therefore
        ' leaves it cached, to be read again; one whose waves are not found is still deleted.
        Dim waveResults As IdTupleDictionary
        Try
            waveResults = _getCachedWaveSequence.Execute(nuggetRawId)
        Catch ex As WaveNotFoundException
            TryCast(_commands(GetType(IDeleteAMeasurement)), IDeleteAMeasurement).Execute(nuggetRawId)
            Throw
        End Try
        TryCast(_commands(GetType(IDeleteAMeasurement)), IDeleteAMeasurement).Execute(nuggetRawId)
        MergeResults(results, waveResults)
        Return results
    End Function

    ''' <summary>
    ''' Copies only the wave keys that results lacks, so the measurement's own values win. If both
    ''' dictionaries hold key K, the value already in results is kept.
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
