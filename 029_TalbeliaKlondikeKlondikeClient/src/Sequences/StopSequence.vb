' Stops measuring and then closes the connection, using two commands taken from the injected
' command map by interface type.
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Namespace Sequences
Public Class StopSequence
    Implements ICanBeExecuted

    Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

    Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
        _commands = commands
    End Sub

    Public Sub Execute() Implements ICanBeExecuted.Execute
        TryCast(_commands(GetType(IStopMeasuring)), IStopMeasuring).Execute()
        ' Runs only after the stop command returns; if stopping throws, the connection is left
        ' open.
        TryCast(_commands(GetType(ICloseTheConnection)), ICloseTheConnection).Execute()
    End Sub
End Class
End Namespace
