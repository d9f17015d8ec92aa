' Clears the whole waves cache with one DELETE request; the reply is parsed only so that a non-OK
' answer raises an exception.
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class DeleteAllWaves
    Inherits CommandWithReplyBase
    Implements IClearTheWavesCache

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Sub Execute() Implements IClearTheWavesCache.Execute
        Dim reply = CommandTransporter.SendAndReceive("DELETE /cache/waves")
        ParseReplay(reply)
    End Sub
End Class
