' Sends the finalize request with the given parameters serialized as a body and returns the
' device's parsed reply.
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class FinalizeFileTransfer
    Inherits CommandWithReplyBase
    Implements IFinalizeFileTransfer

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Function Execute(ByVal parameters As IdTupleDictionary) As IdTupleDictionary Implements IFinalizeFileTransfer.Execute
        ' The verb line and the document are joined by CRLF; BuildDocument converts the parameters
        ' and serializes them through the reply parser.
        Dim commandTobeSend = "PUT /file/finalize" & vbCrLf & BuildDocument(parameters)
        Dim reply = CommandTransporter.SendAndReceive(commandTobeSend)
        Return ParseReplay(reply)
    End Function
End Class
