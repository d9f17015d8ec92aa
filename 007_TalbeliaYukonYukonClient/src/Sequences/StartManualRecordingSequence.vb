Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences
    Public Class StartManualRecordingSequence
        Implements ICanBeExecuted

        ''' <summary>
        ''' Command table keyed by interface type; the entry under IStartTriggering must implement
        ''' IStartTriggering.
        ''' </summary>
        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            _commands = commands
        End Sub

        Public Sub Execute() Implements ICanBeExecuted.Execute
            ' Manual recording is driven by the triggering command, not by IStartMeasuring.
            TryCast(_commands(GetType(IStartTriggering)), IStartTriggering).Execute()
        End Sub
    End Class
End Namespace
