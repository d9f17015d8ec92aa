Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences
    Public Class SkipZeroStabilizingSequence
        Implements ICanBeExecuted

        ''' <summary>
        ''' Command table keyed by interface type; the lookup in Execute relies on the entry stored
        ''' under a type actually implementing that type.
        ''' </summary>
        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            _commands = commands
        End Sub

        Public Sub Execute() Implements ICanBeExecuted.Execute
            ' Needs an ICancelIonChamberStabilizing registered under its own type. A missing key
            ' throws KeyNotFoundException.
            TryCast(_commands(GetType(ICancelIonChamberStabilizing)), ICancelIonChamberStabilizing).Execute()
        End Sub
    End Class
End Namespace
