Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class SetSettings
    Inherits CommandWithReplyBase
    Implements ISetSettings

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Sub Execute(ByVal settings As IdTupleDictionary) Implements ISetSettings.Execute
        ' The counterpart of GetSettings: the settings document follows the header line. A reply
        ' without "OK" throws CommandErrorInReplyException.
        Dim reply = CommandTransporter.SendAndReceive("PUT /measuring/settings" & vbCrLf & BuildDocument(settings))
        ParseReplay(reply)
    End Sub
End Class
