' Clears the measurement cache with a DELETE on the cache root. The parsed reply is discarded,
' leaving the base-class OK check as the only visible result.
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class DeleteCache
    Inherits CommandWithReplyBase
    Implements IClearTheMeasurementCache

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Sub Execute() Implements IClearTheMeasurementCache.Execute
        Dim reply = CommandTransporter.SendAndReceive("DELETE /cache")
        ParseReplay(reply)
    End Sub
End Class
