' Fetches the first cached measurement and returns its parsed fields. A reply lacking "OK" makes
' the base class throw CommandErrorInReplyException.
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class GetFirstMeasurement
    Inherits CommandWithReplyBase
    Implements IGetTheFirstMeasurement

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Function Execute() As IdTupleDictionary Implements IGetTheFirstMeasurement.Execute
        Dim reply = CommandTransporter.SendAndReceive("GET /cache/measurements/first")
        Return ParseReplay(reply)
    End Function
End Class
