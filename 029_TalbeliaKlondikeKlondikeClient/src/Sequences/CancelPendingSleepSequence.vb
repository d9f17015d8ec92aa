' Adapts the ICancelPendingSleep command, looked up in the shared command dictionary by its
' interface type, to the ICanBeExecuted contract.
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Sequences
Public Class CancelPendingSleepSequence
    Implements ICanBeExecuted

    Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

    Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
        _commands = commands
    End Sub

    Public Sub Execute() Implements ICanBeExecuted.Execute
        ' A missing key throws KeyNotFoundException. An entry of another type gives Nothing from
        ' TryCast, and the call then fails with NullReferenceException.
        TryCast(_commands(GetType(ICancelPendingSleep)), ICancelPendingSleep).Execute()
    End Sub
End Class
End Namespace
