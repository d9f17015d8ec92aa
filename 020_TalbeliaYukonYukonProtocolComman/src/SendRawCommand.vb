Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class SendRawCommand
    Inherits CommandWithReplyBase
    Implements ISendARawCommand

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Function Execute(ByVal command As String) As String Implements ISendARawCommand.Execute
        ' Returns the raw reply with no "OK" check, so error replies come back as text.
        Return CommandTransporter.SendAndReceive(command)
    End Function
End Class
