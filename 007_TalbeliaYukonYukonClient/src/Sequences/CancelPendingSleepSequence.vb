' Cancels a pending sleep by running the ICancelPendingSleep command taken from the shared
' dictionary of commands keyed by interface type.
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences

    Public Class CancelPendingSleepSequence : Implements ICanBeExecuted

        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            _commands = commands
        End Sub

        Public Sub Execute() Implements ICanBeExecuted.Execute

            ' A missing key throws KeyNotFoundException.
            TryCast(_commands(GetType(ICancelPendingSleep)), ICancelPendingSleep).Execute()

        End Sub

    End Class

End Namespace
