' Narrows GetWaveSequence so that a WaveNotFoundException from its wave fetch is logged at Info
' level and swallowed, while any other exception still reaches the caller.
Imports Obdedex.LogWrapper

Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences

    Public Class GetWaveAndSuppressWaveNotFoundSequence : Inherits GetWaveSequence

        ''' <summary>
        ''' Overridden so that log entries carry this class's name.
        ''' </summary>
        Protected Overrides ReadOnly Property Log As Logger = New Logger(GetType(GetWaveAndSuppressWaveNotFoundSequence).FullName)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            MyBase.New(commands)
        End Sub

        Protected Friend Overrides Sub GetWaveAndThrowExceptionOnWaveNotFound(action As System.Action)

            Try
                MyBase.GetWaveAndThrowExceptionOnWaveNotFound(action)

            Catch ex As Contracts.Exceptions.WaveNotFoundException
                Log.Log(LogLevel.Info, "WaveNotFoundException suppressed.", ex)
            End Try

        End Sub

    End Class

End Namespace
