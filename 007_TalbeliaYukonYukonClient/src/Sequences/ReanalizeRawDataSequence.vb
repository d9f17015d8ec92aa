' Runs the raw-data reanalysis command and, when its result holds a "Results" entry, replaces the
' result with that nested dictionary. It then reads the nested DgId as a Long, fetches cached wave
' results for that id and adds them. A result without "Results" is converted and returned as the
' command produced it.
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences
    Public Class ReanalizeRawDataSequence
        Implements ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary)

        Private Const ResultsToken As String = "Results"
        Private Const NuggetRawIdToken As String = "DgId"

        Protected ReadOnly Property Log As Logger = New Logger(GetType(ReanalizeRawDataSequence).FullName)
        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)
        Private ReadOnly _getCachedWaveSequence As ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand),
                       getCachedWaveSequence As ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary))
            _commands = commands
            _getCachedWaveSequence = getCachedWaveSequence
        End Sub

        Public Function Execute(data As YukonDataDictionary) As YukonDataDictionary Implements ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary).Execute
            Dim reanalizeCommand = TryCast(_commands(GetType(IReanalizeRawData)), IReanalizeRawData)
            Dim result = reanalizeCommand.Execute(data)

            If result.ContainsKey(ResultsToken) Then
                ' From here on the returned data is the nested dictionary, not the outer command
                ' result.
                result = DirectCast(result(ResultsToken), IdTupleDictionary)
                Dim ordinaryResultId = CLng(result(NuggetRawIdToken))
                Dim waveResults = _getCachedWaveSequence.Execute(ordinaryResultId)

                MergeResults(result, waveResults)
            End If

            Return YukonDataDictionary.Convert(result)
        End Function

        ''' <summary>
        ''' Changes results in place and keeps existing values on key clashes; results {A=1} with
        ''' waves {A=2, B=3} becomes {A=1, B=3}.
        ''' </summary>
        Private Shared Sub MergeResults(results As IdTupleDictionary, waveResults As IdTupleDictionary)
            For Each item In waveResults
                If Not results.ContainsKey(item.Key) Then
                    results.Add(item.Key, item.Value)
                End If
            Next
        End Sub

    End Class
End Namespace
