' Fetches the last cached measurement and returns its parsed fields. A reply lacking "OK" makes
' the base class throw CommandErrorInReplyException.
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class GetLastMeasurement
    Inherits CommandWithReplyBase
    Implements IGetTheLastMeasurement

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Function Execute() As IdTupleDictionary Implements IGetTheLastMeasurement.Execute
        Dim reply = CommandTransporter.SendAndReceive("GET /cache/measurements/last")
        Return ParseReplay(reply)
    End Function
End Class
