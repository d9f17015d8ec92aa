Imports Talbelia.Yukon.YukonProtocol.Contracts

''' <summary>
''' Counterpart of StartTriggering, sent the same way as a header line with no body.
''' </summary>
Public Class StopTriggering
    Inherits CommandWithReplyBase
    Implements IStopTriggering

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Sub Execute() Implements IStopTriggering.Execute
        ' Ends the manual exposure started by StartTriggering.
        Dim reply = CommandTransporter.SendAndReceive("PUT /measuring/trigger/stop")
        ' Parsed only for its check; the returned dictionary is not used.
        ParseReplay(reply)
    End Sub
End Class
