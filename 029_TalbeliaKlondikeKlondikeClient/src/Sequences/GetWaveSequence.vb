Option Explicit On

Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts.Exceptions

Namespace Sequences

    Public Class GetWaveSequence
        Inherits GetWaveSequenceBase(Of IGetTheFullWavesOfAMeasurement)
        Implements ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary)
        Implements Contracts.ICanBeCanceled

        ''' <summary>
        ''' Each subclass supplies its own logger through the Log override, so log entries carry the
        ''' concrete sequence's name.
        ''' </summary>
        Private _Log As New Logger(GetType(GetWaveSequence).FullName)

        Protected Overrides ReadOnly Property Log As Logger
            Get
                Return _Log
            End Get
        End Property

        Sub New(ByVal commands As Dictionary(Of Type, IExecuteACommand))
            MyBase.New(commands)
        End Sub

        ''' <summary>
        ''' Cancellation is passed to the download command. The CommandCanceledException it raises
        ''' is caught below, so Execute returns an empty result instead of throwing.
        ''' </summary>
        Public Sub Cancel() Implements Contracts.ICanBeCanceled.Cancel
            GetWaveCommand.Cancel()
        End Sub

        Public Overloads Function Execute(ByVal measurementId As Long) As IdTupleDictionary Implements ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary).Execute
            '100 Enter
            Log.Log(LogLevel.Debug, "Enter")
            'Initialise result object to empty. If the download is successful, resultTuples will be populated.
            Dim resultTuples As IdTupleDictionary = New IdTupleDictionary
            'Execute Full Resolution Wave Download. If Wave ID missing, IdTupleDictionary remains empty. Other failures will throw.
            GetWaveAndThrowExceptionOnWaveNotFound(
                Sub()
                    ' CInt throws OverflowException for measurement IDs outside the Integer range.
                    resultTuples = GetWaveCommand.Execute(CInt(measurementId))
                End Sub)
            'If the command is successful, resultTuples will have been replaced by a copy of the IdTupleDictionary response object.
            'This response object will be used by the Appllication to create the API response, so remove
            'the extraneous Wave data from the tuples here and return a waveData object that will be used
            'to create a downsampled wave data view at a later point
            Dim waveData as IdTupleDictionary = ExtractAndConvertWaveData(resultTuples)
            '900 Exit, return result
            Log.Log(LogLevel.Debug, "Exit")
            ' Only the WaveData part of the reply is returned. It is empty when the download was
            ' cancelled or the reply has no WaveData entry.
            Return waveData
        End Function

        ''' <summary>
        ''' A Nothing action does nothing. Only an error reply with code 404 becomes
        ''' WaveNotFoundException. Other error replies are rethrown unchanged, and cancellation is
        ''' logged and swallowed.
        ''' </summary>
        Protected Friend Overridable Sub GetWaveAndThrowExceptionOnWaveNotFound(ByVal action As Action)
            If action IsNot Nothing Then
                Try
                    action.Invoke()
                Catch ex As CommandErrorInReplyException
                    Dim waveNotFound As Exception = ExtractWaveNotFoundException(ex)
                    If waveNotFound IsNot Nothing Then
                        Throw waveNotFound
                    End If
                    ' A bare Throw keeps the original exception and stack trace.
                    Throw
                Catch ex As CommandCanceledException
                    Log.Log(LogLevel.Warning, "Wave Download Cancelled", ex)
                End Try
            End If
        End Sub
    End Class

End Namespace
