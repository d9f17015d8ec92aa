Imports Talbelia.Yukon.YukonClient.Contracts

Namespace Sequences

    Partial Public Class YukonSequence

        ''' <summary>
        ''' True when the current state is a T and the state of the previous poll was not (or
        ''' there was none since Reset).
        ''' </summary>
        Private Function HasStateChanged(Of T As YukonStateBase)(currentState As YukonStateBase) As Boolean
            Return TypeOf currentState Is T AndAlso TypeOf _lastState IsNot T
        End Function

    End Class

End Namespace
