' Stands in where a sequence from measurement id to results is expected but nothing should be
' fetched.
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts
Namespace Sequences

    Public Class GetEmptyResultsDummySequence : Implements ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary)

        Public Function Execute(data As Long) As IdTupleDictionary Implements ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary).Execute

            ' The id is ignored, and each call returns a fresh empty dictionary that callers may
            ' fill.
            Return New IdTupleDictionary

        End Function

    End Class

End Namespace
