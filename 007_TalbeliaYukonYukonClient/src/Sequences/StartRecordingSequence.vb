Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences
    Public Class StartRecordingSequence
        Implements ICanBeExecuted

        ''' <summary>
        ''' Command table keyed by interface type; the entry under IStartMeasuring must implement
        ''' IStartMeasuring.
        ''' </summary>
        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            _commands = commands
        End Sub

        Public Sub Execute() Implements ICanBeExecuted.Execute
            ' Paired with StopRecordingSequence, which ends the recording through IStopMeasuring.
            TryCast(_commands(GetType(IStartMeasuring)), IStartMeasuring).Execute()
        End Sub
    End Class
End Namespace
