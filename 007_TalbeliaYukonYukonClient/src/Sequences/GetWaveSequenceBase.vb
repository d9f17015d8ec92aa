' Shared code for wave download sequences. Commands are looked up by their interface type in the
' dictionary given to the constructor, and replies are unpacked from their WaveData entry. Each
' channel's Base64 text is then decoded into a Single array. Derived classes supply the logger and
' call StopMeasuring, StartMeasuring and ExtractWaveNotFoundException around their command calls.
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonClient.Contracts.Exceptions
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions

Namespace Sequences
    Public MustInherit Class GetWaveSequenceBase(Of T As Class)

        Protected Const WavesKey As String = "Waves"
        Private Const WaveDataKey As String = "WaveData"
        ''' <summary>
        ''' This is keyed by command interface type and must contain T, IStopMeasuring and
        ''' IStartMeasuring for the members that use them.
        ''' </summary>
        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

        Protected MustOverride ReadOnly Property Log As Logger

        Protected ReadOnly Property GetWaveCommand As T
            Get
                ' The Dictionary indexer throws KeyNotFoundException if T was never registered,
                ' and TryCast yields Nothing if the registered command does not implement T.
                Return TryCast(Me._commands(GetType(T)), T)
            End Get
        End Property

        Protected Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            Me._commands = commands
        End Sub

        Protected Sub StopMeasuring()
            Log.Log(LogLevel.Trace, "Enter")
            TryCast(Me._commands(GetType(IStopMeasuring)), IStopMeasuring).Execute()
            Log.Log(LogLevel.Trace, "Exit")
        End Sub

        Protected Sub StartMeasuring()
            Log.Log(LogLevel.Trace, "Enter")
            TryCast(Me._commands(GetType(IStartMeasuring)), IStartMeasuring).Execute()
            Log.Log(LogLevel.Trace, "Exit")
        End Sub

        Protected Function ExtractAndConvertWaveData(waveTuples As IdTupleDictionary) As IdTupleDictionary
            If waveTuples Is Nothing Then
                Throw New ArgumentNullException(NameOf(waveTuples))
            End If
            Dim waveData = New IdTupleDictionary
            ' A reply with no WaveData gives an empty dictionary, which GetWaveSequence treats as
            ' a single chunk.
            If waveTuples.ContainsKey(WaveDataKey) Then
                waveData = DirectCast(waveTuples(WaveDataKey), IdTupleDictionary)
                ' The decoding happens in place, so the nested dictionary from the reply is
                ' modified and returned.
                ConvertBase64Waves(waveData)
            End If
            Return waveData
        End Function

        Private Shared Sub ConvertBase64Waves(results As IdTupleDictionary)
            ' Any WaveData entry must contain Waves, which maps each channel name to its Base64
            ' text.
            Dim singleArrayWaves As IdTupleDictionary = DirectCast(results(WavesKey), IdTupleDictionary)
            Dim singlesWaves As New IdTupleDictionary()
            For Each kvp As KeyValuePair(Of String, Object) In singleArrayWaves
                singlesWaves.Add(kvp.Key, ConvertBase64EncodedWaveDataToSingleArray(kvp.Value))
            Next
            results.Remove(WavesKey)
            results.Add(WavesKey, YukonDataDictionary.Convert(singlesWaves))
        End Sub

#Region "FromBase64ByteArrayToSingleArray"
        Private Shared Function ConvertBase64EncodedWaveDataToSingleArray(input As Object) As Single()
            Dim singleArray = Array.Empty(Of Single)()
            ' Values that are not strings become empty arrays, and malformed Base64 is reported as
            ' FullResolutionWaveDownloadFailedException.
            Dim base64EncodedString As String = TryCast(input, String)
            If base64EncodedString IsNot Nothing Then
                Try
                    Dim bytes As Byte() = Convert.FromBase64String(base64EncodedString)
                    singleArray = ByteArrayToSingleArray(bytes)
                Catch ex As FormatException
                    Throw New FullResolutionWaveDownloadFailedException("Exception occurred during conversion from Base64 string", ex)
                End Try
            End If
            Return singleArray
        End Function

        Private Shared Function ByteArrayToSingleArray(byteArray As Byte()) As Single()
            Dim singleArray As Single() = Array.Empty(Of Single)()
            If byteArray IsNot Nothing Then
                ' The upper bound is the count minus one. For example, 10 bytes give 2 values and
                ' the last 2 bytes are dropped, while an empty input gives New Single(-1), which
                ' is an empty array.
                singleArray = New Single((byteArray.Length \ 4) - 1) {}
                For i As Integer = 0 To singleArray.Length - 1
                    ' BitConverter reads each group of four bytes in the machine's byte order.
                    singleArray(i) = BitConverter.ToSingle(byteArray, i * 4)
                Next
            End If
            Return singleArray
        End Function

#End Region

#Region "Error Handling"
        Protected Function ExtractWaveNotFoundException(ex As CommandErrorInReplyException) As Exception
            Dim result As Exception = Nothing
            If ex Is Nothing Then
                result = Nothing
            Else
                Dim thrownException As WaveNotFoundException = Nothing
                Dim errorCode As Integer = -1
                ' The code stays -1 when the reply carries no ErrorCode, so such errors are not
                ' mapped.
                If ex.Results IsNot Nothing AndAlso ex.Results.ContainsKey("ErrorCode") Then
                    errorCode = CInt(ex.Results("ErrorCode"))
                End If
                If errorCode = 404 Then
                    Log.Log(LogLevel.Warning, "No wave present with given ID.", ex)
                    thrownException = New WaveNotFoundException()
                End If
                ' Returning Nothing tells the caller to rethrow the original exception.
                result = thrownException
            End If
            Return result
        End Function
#End Region

    End Class
End Namespace
