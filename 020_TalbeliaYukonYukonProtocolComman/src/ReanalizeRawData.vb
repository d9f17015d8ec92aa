Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class ReanalizeRawData
    Inherits CommandWithReplyBase
    Implements IReanalizeRawData

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Function Execute(ByVal settings As IdTupleDictionary) As IdTupleDictionary Implements IReanalizeRawData.Execute
        ' The host analyzes its recorded raw data again with these settings and replies with the
        ' new results.
        Dim reply = CommandTransporter.SendAndReceive("PUT /measuring/reanalyze" & vbCrLf & BuildDocument(settings))
        Return ParseReplay(reply)
    End Function
End Class
