Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class GetSettings
    Inherits CommandWithReplyBase
    Implements IGetSettings

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Function Execute() As IdTupleDictionary Implements IGetSettings.Execute
        ' Reads the measuring settings. A reply without "OK" throws
        ' CommandErrorInReplyException instead of returning a dictionary.
        Dim reply = CommandTransporter.SendAndReceive("GET /measuring/settings")
        Return ParseReplay(reply)
    End Function
End Class
