Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class StopMeasurement
    Inherits CommandWithReplyBase
    Implements IStopMeasuring

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Sub Execute() Implements IStopMeasuring.Execute
        ' Stops the digitizer; the reply is parsed only for its "OK" check.
        Dim reply = CommandTransporter.SendAndReceive("PUT /measuring/stop")
        ParseReplay(reply)
    End Sub
End Class
