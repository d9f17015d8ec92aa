' Requests the system descriptors and returns them as an IdTupleDictionary. A reply without "OK"
' throws instead of returning.
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class GetDescriptors
    Inherits CommandWithReplyBase
    Implements IGetDescriptors

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Function Execute() As IdTupleDictionary Implements IGetDescriptors.Execute
        Dim reply = CommandTransporter.SendAndReceive("GET /system/descriptors")
        Return ParseReplay(reply)
    End Function
End Class
