' Fetches the preview waves of a measurement through the base class's GetWaveCommand. A reply
' error that the base class recognises as wave-not-found is treated as no data, and the data,
' empty or not, is then passed through the base class's ExtractAndConvertWaveData.
Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts.Exceptions

Namespace Sequences
Public Class GetPreviewWaveSequence
    Inherits GetWaveSequenceBase(Of IGetThePreviewWavesOfAMeasurement)
    Implements ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary)

    ''' <summary>
    ''' Each instance has its own logger named after this type's full name, and the base class
    ''' reaches it through the overridden Log property.
    ''' </summary>
    Private _Log As Logger
    Protected Overrides ReadOnly Property Log As Logger
        Get
            Return _Log
        End Get
    End Property

    Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
        MyBase.New(commands)
        _Log = New Logger(GetType(GetPreviewWaveSequence).FullName)
    End Sub

    Public Function Execute(measurementId As Long) As IdTupleDictionary Implements ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary).Execute
        Dim waveData = New IdTupleDictionary()
        ' waveData starts as an empty dictionary, so when the not-found error is suppressed the
        ' empty dictionary is what gets converted.
        GetWaveAndSuppressWaveNotFoundException(Sub() waveData = GetWaveCommand.Execute(measurementId))

        Return ExtractAndConvertWaveData(waveData)
    End Function

    Private Sub GetWaveAndSuppressWaveNotFoundException(action As Action)
        Try
            action.Invoke()
        Catch ex As CommandErrorInReplyException
            ' ExtractWaveNotFoundException returns Nothing for any other command error, and that
            ' error is rethrown with its stack trace intact.
            If ExtractWaveNotFoundException(ex) Is Nothing Then
                Throw
            End If
        End Try
    End Sub

End Class
End Namespace
