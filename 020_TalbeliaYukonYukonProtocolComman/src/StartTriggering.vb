Imports Talbelia.Yukon.YukonProtocol.Contracts

''' <summary>
''' Command without a body: only the header line goes to the transporter.
''' </summary>
Public Class StartTriggering
    Inherits CommandWithReplyBase
    Implements IStartTriggering

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Sub Execute() Implements IStartTriggering.Execute
        ' Starts a manual (software-triggered) exposure.
        Dim reply = CommandTransporter.SendAndReceive("PUT /measuring/trigger/start")
        ' The parsed result is dropped; the reply is parsed only so that a failing reply is raised
        ' as an exception, as SetSettings describes.
        ParseReplay(reply)
    End Sub
End Class
