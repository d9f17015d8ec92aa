' A no-op wave sequence that ignores the measurement id, sends no command and returns a new empty
' IdTupleDictionary on every call.
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Sequences
Public Class GetEmptyResultsDummySequence
    Implements ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary)

    Public Function Execute(data As Long) As IdTupleDictionary Implements ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary).Execute
        Return New IdTupleDictionary()
    End Function
End Class
End Namespace
