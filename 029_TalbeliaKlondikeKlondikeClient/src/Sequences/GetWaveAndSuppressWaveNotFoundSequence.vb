Option Explicit On

Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Sequences

    ''' <summary>
    ''' Reuses the inherited wave-fetch sequence and overrides only its fetch step and its logger,
    ''' so a missing wave is logged under this class's own name.
    ''' </summary>
    Public Class GetWaveAndSuppressWaveNotFoundSequence
        Inherits GetWaveSequence

        ''' <summary>
        ''' Each instance gets its own logger, named after this class's full type name.
        ''' </summary>
        Private _Log As New Logger(GetType(GetWaveAndSuppressWaveNotFoundSequence).FullName)

        Protected Overrides ReadOnly Property Log As Logger
            Get
                Return _Log
            End Get
        End Property

        ''' <summary>
        ''' The command map goes straight to the base; this class adds no setup of its own.
        ''' </summary>
        Sub New(ByVal commands As Dictionary(Of Type, IExecuteACommand))
            MyBase.New(commands)
        End Sub

        ''' <summary>
        ''' A not-found reply is logged and swallowed, so Execute returns an empty dictionary. All
        ''' other errors still propagate.
        ''' </summary>
        Protected Friend Overrides Sub GetWaveAndThrowExceptionOnWaveNotFound(ByVal action As Action)
            Try
                MyBase.GetWaveAndThrowExceptionOnWaveNotFound(action)
            Catch ex As WaveNotFoundException
                ' The exception object is passed to the log, so its details are kept even though
                ' the caller never sees the error.
                Log.Log(LogLevel.Information, "WaveNotFoundException suppressed.", ex)
            End Try
        End Sub

    End Class

End Namespace
