' Returns the system state by running the IGetTheSystemState command taken from a type-keyed
' command dictionary.
Option Explicit On

Imports System.Collections.Generic
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Sequences

    Public Class GetStateSequence
        Implements ICanBeExecutedWithResult(Of IdTupleDictionary)

        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

        Public Sub New(ByVal commands As Dictionary(Of Type, IExecuteACommand))
            _commands = commands
        End Sub

        Public Function Execute() As IdTupleDictionary Implements ICanBeExecutedWithResult(Of IdTupleDictionary).Execute
            ' A missing key throws KeyNotFoundException; an entry of another type gives Nothing
            ' from TryCast, so Execute fails.
            Return TryCast(_commands(GetType(IGetTheSystemState)), IGetTheSystemState).Execute()
        End Function
    End Class

End Namespace
