Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' Sends a single DELETE on the waves cache path with no id, unlike DeleteWaves, which targets one
''' measurement.
''' </summary>
Public Class DeleteAllWaves
    Inherits CommandWithReplyBase
    Implements IClearTheWavesCache

    ''' <summary>
    ''' The base also gets a new ThreadSleeper that is created here and not injected.
    ''' </summary>
    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Sub Execute() Implements IClearTheWavesCache.Execute
        ' Clears every cached wave. ParseReplay throws when the reply lacks "OK".
        Dim reply As String = CommandTransporter.SendAndReceive("DELETE /cache/waves")
        ParseReplay(reply)
    End Sub

End Class
End Namespace
