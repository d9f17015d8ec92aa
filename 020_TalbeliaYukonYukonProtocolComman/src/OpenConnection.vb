Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class OpenConnection
    Inherits CommandWithReplyBase
    Implements IOpenTheConnection

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Sub Execute() Implements IOpenTheConnection.Execute
        ' Announces the client; DELETE on the same path (sent by the transporter's Close) ends it.
        Dim reply = CommandTransporter.SendAndReceive("PUT /system/connection")
        ParseReplay(reply)
    End Sub
End Class
