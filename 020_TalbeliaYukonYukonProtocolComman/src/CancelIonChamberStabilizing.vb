' Stops zero stabilizing by sending a DELETE on that system state. The parsed result is discarded,
' so a reply lacking "OK" surfacing as CommandErrorInReplyException is the only outcome a caller
' sees.
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class CancelIonChamberStabilizing
    Inherits CommandWithReplyBase
    Implements ICancelIonChamberStabilizing

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Sub Execute() Implements ICancelIonChamberStabilizing.Execute
        Dim reply = CommandTransporter.SendAndReceive("DELETE /system/state/zerostabilizing")
        ParseReplay(reply)
    End Sub
End Class
