' Cancels a pending sleep by deleting that system state. The parsed reply is dropped, so the call
' only reports failure, by throwing on a non-OK reply.
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class CancelPendingSleep
    Inherits CommandWithReplyBase
    Implements ICancelPendingSleep

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Sub Execute() Implements ICancelPendingSleep.Execute
        Dim reply = CommandTransporter.SendAndReceive("DELETE /system/state/sleeppending")
        ParseReplay(reply)
    End Sub
End Class
