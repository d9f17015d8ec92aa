Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences

    ''' <summary>
    ''' Reads the first cached measurement and its waves, removes it from the cache, then adds its
    ''' wave entries to the same dictionary.
    ''' </summary>
    Public Class GetFirstCachedMeasurementSequence : Implements ICanBeExecutedWithResult(Of IdTupleDictionary)

        Private Const ResultsToken As String = "Results"
        Private Const NuggetRawIdToken As String = "DgId"

        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)
        Private ReadOnly _getCachedWaveSequence As ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand), getCachedWaveSequence As ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary))

            _commands = commands
            _getCachedWaveSequence = getCachedWaveSequence

        End Sub

        Public Function Execute() As IdTupleDictionary Implements ICanBeExecutedWithResult(Of IdTupleDictionary).Execute

            ' The reply's "Results" entry must be an IdTupleDictionary; DirectCast throws
            ' otherwise.
            Dim resultDictionary = DirectCast(TryCast(_commands(GetType(IGetTheFirstMeasurement)), IGetTheFirstMeasurement).Execute()(ResultsToken), IdTupleDictionary)
            ' A missing "DgId" entry throws here, before the delete runs, so the measurement stays
            ' cached.
            Dim measurementId = CLng(resultDictionary(NuggetRawIdToken))

            ' Waves are fetched before the delete, using only the measurement id. A failing fetch
            ' leaves the measurement cached, to be read again.
            Dim waveResults = _getCachedWaveSequence.Execute(measurementId)

            'Always call 'DELNAG' to remove the measurement from the measurement cache after reading the first measurement
            TryCast(_commands(GetType(IDeleteAMeasurement)), IDeleteAMeasurement).Execute(measurementId)
            MergeResults(resultDictionary, waveResults)

            Return resultDictionary

        End Function

        ''' <summary>
        ''' Entries already in results win. For example, if both hold "DgId", the wave value is
        ''' dropped.
        ''' </summary>
        Private Shared Sub MergeResults(results As IdTupleDictionary, waveResults As IdTupleDictionary)

            For Each item In waveResults
                If results.ContainsKey(item.Key) = False Then
                    results.Add(item.Key, item.Value)
                End If
            Next

        End Sub

    End Class

End Namespace
