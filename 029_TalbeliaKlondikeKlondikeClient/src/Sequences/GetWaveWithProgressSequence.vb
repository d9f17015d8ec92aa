' Runs the full-resolution wave download of GetWaveSequence with realtime measuring paused and
' forwards the download command's progress events as its own. The overridden download step uses
' try/finally: stop measuring, subscribe to progress, run the base download, then unsubscribe and
' restart measuring whether it succeeds, throws or reports a missing wave. The command comes from
' the shared dictionary through GetWaveCommand.
Option Explicit On

Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Sequences

    Public Class GetWaveWithProgressSequence
        Inherits GetWaveSequence
        Implements IReportProgress

        Private _Log As New Logger(GetType(GetWaveWithProgressSequence).FullName)

        Protected Overrides ReadOnly Property Log As Logger
            Get
                Return _Log
            End Get
        End Property

        ''' <summary>
        ''' Private event implementing IReportProgress.ProgressChanged; callers subscribe through
        ''' that interface.
        ''' </summary>
        Private Event ProgressChangedEvent As EventHandler(Of ProgressChangedEventArgs) Implements IReportProgress.ProgressChanged

        Sub New(ByVal commands As Dictionary(Of Type, IExecuteACommand))
            MyBase.New(commands)
        End Sub

        Protected Friend Overrides Sub GetWaveAndThrowExceptionOnWaveNotFound(ByVal action As Action)
            Try
                ' Inside Try, so a failing stop still runs the detach and restart in Finally.
                StopMeasuring()
                'Attach to full-resolution wave download progress reporting event
                AttachToCommandProgressChangedEvent()
                'Execute Full Resolution Wave Download. If Wave ID missing, IdTupleDictionary remains empty. Other failures will throw.
                MyBase.GetWaveAndThrowExceptionOnWaveNotFound(action)
            Finally
                'Detach from full-resolution wave download progress reporting event and restart realtime measuring
                DettachFromCommandProgressChangedEvent()
                StartMeasuring()
            End Try
        End Sub

        Private Sub AttachToCommandProgressChangedEvent()
            AddHandler GetWaveCommand.ProgressChanged, AddressOf OnCommandProgressChanged
        End Sub

        Private Sub DettachFromCommandProgressChangedEvent()
            RemoveHandler GetWaveCommand.ProgressChanged, AddressOf OnCommandProgressChanged
        End Sub

        Private Sub OnCommandProgressChanged(sender As Object, e As ProgressChangedEventArgs)
            ' New args carry only Progress; the command stays the sender.
            RaiseEvent ProgressChangedEvent(sender, New ProgressChangedEventArgs(e.Progress))
        End Sub

    End Class

End Namespace
