Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences
    Public Class StopRecordingSequence
        Implements ICanBeExecuted

        ''' <summary>
        ''' Command table keyed by interface type; the entry under IStopMeasuring must implement
        ''' IStopMeasuring.
        ''' </summary>
        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            _commands = commands
        End Sub

        Public Sub Execute() Implements ICanBeExecuted.Execute
            ' This is the same command OpenConnectionSequence sends before its idle check.
            TryCast(_commands(GetType(IStopMeasuring)), IStopMeasuring).Execute()
        End Sub
    End Class
End Namespace
