Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences

    ''' <summary>
    ''' Fetches the system state by looking up the system-state command in a type-keyed command
    ''' table and returning its result.
    ''' </summary>
    Public Class GetStateSequence : Implements ICanBeExecutedWithResult(Of IdTupleDictionary)

        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            _commands = commands
        End Sub

        ''' <summary>
        ''' A missing key throws KeyNotFoundException, and an entry not implementing
        ''' IGetTheSystemState makes TryCast yield Nothing, so the call throws
        ''' NullReferenceException.
        ''' </summary>
        Public Function Execute() As IdTupleDictionary Implements ICanBeExecutedWithResult(Of IdTupleDictionary).Execute

            ' Returns the command's reply as is, with no token lookup or conversion.
            Return TryCast(_commands(GetType(IGetTheSystemState)), IGetTheSystemState).Execute

        End Function

    End Class

End Namespace
