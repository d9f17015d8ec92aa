' Fetches a measurement's preview waves with the command type given to the generic base, then
' converts them with the base's ExtractAndConvertWaveData. A reply error that the base recognises
' as wave-not-found is swallowed. A measurement without preview waves therefore yields the
' conversion of an empty dictionary instead of an exception.
Imports Obdedex.LogWrapper

Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions

Namespace Sequences

    Public Class GetPreviewWaveSequence : Inherits GetWaveSequenceBase(Of IGetThePreviewWavesOfAMeasurement) : Implements ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary)

        Protected Overrides ReadOnly Property Log As Logger = New Logger(GetType(GetPreviewWaveSequence).FullName)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            MyBase.New(commands)
        End Sub

        Public Function Execute(measurementId As Long) As IdTupleDictionary Implements ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary).Execute

            Dim results As New IdTupleDictionary
            GetWaveAndSuppressWaveNotFoundException(Sub() results = GetWaveCommand.Execute(measurementId))
            Return ExtractAndConvertWaveData(results)

        End Function

        Private Sub GetWaveAndSuppressWaveNotFoundException(action As Action)

            Try

                action()

            Catch ex As CommandErrorInReplyException
                ' Any other command error is rethrown with its original stack, and other exception
                ' types are never caught here.
                If ExtractWaveNotFoundException(ex) Is Nothing Then
                    Throw
                End If

            End Try

        End Sub

    End Class

End Namespace
