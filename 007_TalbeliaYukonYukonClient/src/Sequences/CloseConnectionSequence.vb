' Stops measuring and then closes the connection, using both commands from the shared command
' dictionary.
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences

    Public Class CloseConnectionSequence : Implements ICanBeExecuted

        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            _commands = commands
        End Sub

        Public Sub Execute() Implements ICanBeExecuted.Execute

            ' Stop runs first; if it throws, the close never runs and the connection is left open.
            TryCast(_commands(GetType(IStopMeasuring)), IStopMeasuring).Execute()
            TryCast(_commands(GetType(ICloseTheConnection)), ICloseTheConnection).Execute()

        End Sub

    End Class

End Namespace
