Option Explicit On

Imports System.Collections.Generic
Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts.Exceptions

Namespace Sequences

    ''' <summary>
    ''' T is the download command interface. It is looked up in the command dictionary by its own
    ''' type.
    ''' </summary>
    Public MustInherit Class GetWaveSequenceBase(Of T As Class)
        Private Const WavesKey As String = "Waves"
        Private Const WaveDataKey As String = "WaveData"

        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)
        Protected MustOverride ReadOnly Property Log As Logger

        Protected ReadOnly Property GetWaveCommand As T
            Get
                ' Nothing if the registered command does not implement T, which makes casts and
                ' calls on it fail.
                Return TryCast(_commands(GetType(T)), T)
            End Get
        End Property

        Protected Sub New(ByVal commands As Dictionary(Of Type, IExecuteACommand))
            _commands = commands
        End Sub

        Protected Sub StopMeasuring()
            '100 Enter
            Log.Log(LogLevel.Debug, "Enter")
            'Stop realtime measuring before commencing wave transfer to avoid wave map corruption
            TryCast(_commands(GetType(IStopMeasuring)), IStopMeasuring).Execute()
            '900 Exit
            Log.Log(LogLevel.Debug, "Exit")
        End Sub

        Protected Sub StartMeasuring()
            '100 Enter
            Log.Log(LogLevel.Debug, "Enter")
            'Restart realtime measuring after a successful wave transfer 
            TryCast(_commands(GetType(IStartMeasuring)), IStartMeasuring).Execute()
            '900 Exit
            Log.Log(LogLevel.Debug, "Exit")
        End Sub

        ''' <summary>
        ''' The WaveData entry of waveTuples is converted in place and returned. A reply with no
        ''' WaveData entry gives a new empty dictionary.
        ''' </summary>
        Protected Overloads Function ExtractAndConvertWaveData(ByVal waveTuples As IdTupleDictionary) As IdTupleDictionary
            If waveTuples Is Nothing Then
                Throw New ArgumentNullException("waveTuples")
            End If
            Dim waveData As IdTupleDictionary = New IdTupleDictionary
            ' Extract the WaveData value from the result object
            'Its Waves value will be a Dictionary containing lists of base64-encoded wave data points
            ' arranged by Measurement ID 
            'These will be converted to collections of floating point numbers
            If waveTuples.ContainsKey(WaveDataKey) Then
                waveData = CType(waveTuples.Item(WaveDataKey), IdTupleDictionary)
                ConvertBase64Waves(waveData)
            End If
            Return waveData
        End Function

        'This function walks through the WaveData object values, replacing the Base64-encoded
        'wavedata string values with an array of Single values
        Private Shared Sub ConvertBase64Waves(ByVal results As IdTupleDictionary)
            ' WaveData must contain a Waves entry holding a dictionary.
            Dim waves As IdTupleDictionary = CType(results.Item(WavesKey), IdTupleDictionary)
            ' Converted values go into a separate dictionary, so waves is not modified while it is
            ' being enumerated.
            Dim convertedWaves As New IdTupleDictionary
            For Each pair As KeyValuePair(Of String, Object) In waves
                convertedWaves.Add(pair.Key, ConvertBase64EncodedWaveDataToSingleArray(pair.Value))
            Next
            results.Remove(WavesKey)
            results.Add(WavesKey, KlondikeDataDictionary.Convert(convertedWaves))
        End Sub

        Private Shared Function ConvertBase64EncodedWaveDataToSingleArray(ByVal input As Object) As Single()
            Dim output() As Single = Array.Empty(Of Single)()
            ' Non-string values, including Nothing, become an empty array rather than an error.
            Dim s As String = TryCast(input, String)
            If s IsNot Nothing Then
                Try
                    output = ByteArrayToSingleArray(Convert.FromBase64String(s))
                Catch ex As FormatException
                    ' Malformed base64 is reported as a download failure, with the FormatException
                    ' kept as the inner exception.
                    Throw New FullResolutionWaveDownloadFailedException("Exception occurred during conversion from Base64 string", ex)
                End Try
            End If
            Return output
        End Function

        Private Shared Function ByteArrayToSingleArray(ByVal byteArray() As Byte) As Single()
            If byteArray Is Nothing Then
                Return Array.Empty(Of Single)()
            End If

            ' Each Single takes 4 bytes, and trailing bytes beyond a multiple of 4 are dropped.
            ' For example, 10 bytes give 2 values, and 0 bytes give an empty array.
            Dim singleArray(byteArray.Length \ 4 - 1) As Single
            For i As Integer = 0 To singleArray.Length - 1
                ' Bytes are read in this machine's byte order (BitConverter.IsLittleEndian).
                singleArray(i) = BitConverter.ToSingle(byteArray, i * 4)
            Next
            Return singleArray
        End Function

        Protected Function ExtractWaveNotFoundException(ByVal ex As CommandErrorInReplyException) As Exception
            If ex Is Nothing Then
                Return Nothing
            End If
            Dim result As WaveNotFoundException = Nothing
            ' -1 stands for "no code", so a reply without ErrorCode returns Nothing and the caller
            ' rethrows the original exception.
            Dim errorCode As Integer = -1
            If ex.Results IsNot Nothing AndAlso ex.Results.ContainsKey("ErrorCode") Then
                errorCode = CInt(ex.Results.Item("ErrorCode"))
            End If
            'We may need to provide some more specific checks here once we have a catalogue of Modbus error codes.
            If errorCode = 404 Then
                Log.Log(LogLevel.Information, "No wave present with given ID.", ex)
                result = New WaveNotFoundException()
            End If
            Return result
        End Function

    End Class


End Namespace
