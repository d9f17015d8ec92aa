Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences
    Public Class StopManualRecordingSequence
        Implements ICanBeExecuted

        ''' <summary>
        ''' Command table keyed by interface type; the entry under IStopTriggering must implement
        ''' IStopTriggering.
        ''' </summary>
        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            _commands = commands
        End Sub

        Public Sub Execute() Implements ICanBeExecuted.Execute
            ' Pairs with StartManualRecordingSequence. Only triggering is stopped, and measuring
            ' is left running.
            TryCast(_commands(GetType(IStopTriggering)), IStopTriggering).Execute()
        End Sub
    End Class
End Namespace
