' Sends the file-transfer abort request and returns the parsed reply; a reply without "OK" makes
' the base class throw instead.
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class AbortFileTransfer
    Inherits CommandWithReplyBase
    Implements IAbortFileTransfer

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Function Execute() As IdTupleDictionary Implements IAbortFileTransfer.Execute
        ' The request carries a trailing line break but no body.
        Dim commandTobeSend = "PUT /file/abort" & vbCrLf
        Dim reply = CommandTransporter.SendAndReceive(commandTobeSend)
        Return ParseReplay(reply)
    End Function
End Class
