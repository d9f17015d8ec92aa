' Runs the IStopTriggering command found in the injected command map under that interface type;
' the map must hold this entry before Execute is called.
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Namespace Sequences
Public Class ManualStopRecordingSequence
    Implements ICanBeExecuted

    Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

    Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
        _commands = commands
    End Sub

    Public Sub Execute() Implements ICanBeExecuted.Execute
        ' A missing key throws KeyNotFoundException, and an entry of another type makes TryCast
        ' return Nothing.
        TryCast(_commands(GetType(IStopTriggering)), IStopTriggering).Execute()
    End Sub
End Class
End Namespace
