' Downloads all waves of a measurement one chunk at a time and joins them into one dictionary.
' Execute loops while ChunkIndex is below TotalChunks. Each pass fetches one chunk through the
' wave command, decodes it with the base class, reads the chunk count from it and appends each
' channel's samples. Cancel may run while Execute is looping: it sets the shared flag and cancels
' the command, and Execute then returns an emptied dictionary. When a reply reports error 404, the
' download fails with WaveNotFoundException.
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonClient.Contracts.Exceptions
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions

Namespace Sequences
    Public Class GetWaveSequence
        Inherits GetWaveSequenceBase(Of IGetTheFullWavesOfAMeasurement)
        Implements ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary)
        Implements Talbelia.Yukon.YukonClient.Contracts.ICanBeCanceled

        ''' <summary>
        ''' Bookkeeping keys found in each decoded chunk; Execute strips them from the final result.
        ''' </summary>
        Private Const ChunkIndexKey As String = "DgChunkIndex"
        Private Const TotalChunksKey As String = "DgTotalChunks"
        Private _Log As Logger = New Logger(GetType(GetWaveSequence).FullName)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            MyBase.New(commands)
        End Sub

        Protected Overrides ReadOnly Property Log As Logger
            Get
                Return _Log
            End Get
        End Property

        ''' <summary>
        ''' The flag is set first so the loop stops after the current chunk. Cancelling the running
        ''' command then ends the transfer early.
        ''' </summary>
        Public Sub Cancel() Implements Talbelia.Yukon.YukonClient.Contracts.ICanBeCanceled.Cancel
            Me.IsExecutionCanceled = True
            Me.GetWaveCommand.Cancel()
        End Sub

        ''' <summary>
        ''' These are exposed to subclasses so that progress can be scaled by the current chunk and
        ''' the total count.
        ''' </summary>
        Protected Property TotalChunks As Integer
        Protected Property ChunkIndex As Integer
        Private Property IsExecutionCanceled As Boolean

        Public Function Execute(measurementId As Long) As IdTupleDictionary Implements ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary).Execute
            Log.Log(LogLevel.Trace, "Enter")
            ' The flag is reset here so that a sequence cancelled earlier can run again.
            Me.IsExecutionCanceled = False
            Dim fullWaveData As IdTupleDictionary = Nothing

            ChunkIndex = 0
            ' This starts at 1 so that the first chunk is always requested, because the real count
            ' is only known from that chunk.
            TotalChunks = 1
            While ChunkIndex < TotalChunks AndAlso Not Me.IsExecutionCanceled
                Dim waveChunk As IdTupleDictionary = Me.GetWaveChunk(measurementId)
                ' A cancelled command leaves an empty chunk with no Waves entry, which
                ' AppendWaveChunk could not merge. For the first chunk the empty result is still
                ' kept, so a dictionary is returned rather than Nothing.
                If Me.IsExecutionCanceled AndAlso fullWaveData IsNot Nothing Then
                    Exit While
                End If
                ' The count is re-read from every chunk. For example, DgTotalChunks = 3 makes the
                ' loop fetch indices 0, 1 and 2.
                TotalChunks = ExtractTotalChunks(waveChunk)
                AppendWaveChunk(fullWaveData, waveChunk)
                ChunkIndex += 1
            End While

            fullWaveData.Remove(TotalChunksKey)
            fullWaveData.Remove(ChunkIndexKey)

            ' A partial download is never handed back; after a cancel the caller gets an empty
            ' dictionary.
            If Me.IsExecutionCanceled Then
                fullWaveData.Clear()
            End If
            Log.Log(LogLevel.Trace, "Exit")
            Return fullWaveData
        End Function

        Private Function GetWaveChunk(measurementId As Long) As IdTupleDictionary
            Dim waveChunk = New IdTupleDictionary()
            ' The chunk starts empty, so a swallowed cancellation still gives
            ' ExtractAndConvertWaveData a dictionary to decode.
            Me.GetWaveAndThrowExceptionOnWaveNotFound(Sub() waveChunk = Me.GetWaveCommand.Execute(CType(measurementId, Integer), Me.ChunkIndex))
            Return Me.ExtractAndConvertWaveData(waveChunk)
        End Function

        Private Shared Function ExtractTotalChunks(waveChunk As IdTupleDictionary) As Integer
            Dim result As Integer
            If Not waveChunk.ContainsKey(TotalChunksKey) Then
                ' Older versions of the yukon return just one cluster of data so in that case, expect that Total Chunks = 1
                result = 1
            Else
                result = CInt(waveChunk(TotalChunksKey))
            End If
            Return result
        End Function

        ''' <summary>
        ''' ByRef lets the first chunk itself become the caller's result, and later chunks are
        ''' merged into it. Channel arrays are joined in call order, so [1,2] followed by [3] gives
        ''' [1,2,3].
        ''' </summary>
        Private Shared Sub AppendWaveChunk(ByRef fullWaveData As IdTupleDictionary, chunkWaveData As IdTupleDictionary)
            If fullWaveData Is Nothing Then
                fullWaveData = chunkWaveData
            Else
                Dim fullWaveSingleArrayData As IdTupleDictionary = DirectCast(fullWaveData(WavesKey), IdTupleDictionary)
                Dim waveChunkSingleArrayData As IdTupleDictionary = DirectCast(chunkWaveData(WavesKey), IdTupleDictionary)

                For Each kvp As KeyValuePair(Of String, Object) In waveChunkSingleArrayData
                    Dim fullWave = DirectCast(fullWaveSingleArrayData(kvp.Key), Single())
                    Dim waveChunk = DirectCast(kvp.Value, Single())
                    fullWave = fullWave.Concat(waveChunk).ToArray()
                    ' Concat builds a new array, so the stored entry must be replaced to keep the
                    ' result.
                    fullWaveSingleArrayData.Remove(kvp.Key)
                    fullWaveSingleArrayData.Add(kvp.Key, fullWave)
                Next

                fullWaveData.Remove(WavesKey)
                fullWaveData.Add(WavesKey, fullWaveSingleArrayData)
            End If
        End Sub

        ''' <summary>
        ''' This method is on place to ease the unit testing.
        ''' </summary>
        Protected Friend Overridable Sub GetWaveAndThrowExceptionOnWaveNotFound(action As Action)
            ' A reply that reports 404 is turned into WaveNotFoundException. Other reply errors
            ' are rethrown with Throw, which keeps their stack trace.
            If action IsNot Nothing Then
                Try
                    action.Invoke()
                Catch ex As CommandErrorInReplyException
                    Dim errorException = Me.ExtractWaveNotFoundException(ex)
                    If errorException IsNot Nothing Then
                        Throw errorException
                    Else
                        Throw
                    End If
                Catch commandCanceledEx As CommandCanceledException
                    Log.Log(LogLevel.Info, "Wave Download Cancelled", commandCanceledEx)
                End Try
            End If
        End Sub
    End Class
End Namespace
