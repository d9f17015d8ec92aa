' Starts measuring, then sends the current local time, using two commands taken from the injected
' command map by interface type.
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Namespace Sequences
Public Class StartSequence
    Implements ICanBeExecuted

    Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

    Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
        _commands = commands
    End Sub

    Public Sub Execute() Implements ICanBeExecuted.Execute
        TryCast(_commands(GetType(IStartMeasuring)), IStartMeasuring).Execute()
        ' Runs only after IStartMeasuring returns, and sends the local clock read at this moment.
        TryCast(_commands(GetType(ISetTheSystemTime)), ISetTheSystemTime).Execute(DateTime.Now)
    End Sub
End Class
End Namespace
