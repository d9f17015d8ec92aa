Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class StartMeasurement
    Inherits CommandWithReplyBase
    Implements IStartMeasuring

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Sub Execute() Implements IStartMeasuring.Execute
        ' Starts the digitizer; the reply is parsed only for its "OK" check.
        Dim reply = CommandTransporter.SendAndReceive("PUT /measuring/start")
        ParseReplay(reply)
    End Sub
End Class
