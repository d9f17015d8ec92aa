Imports Talbelia.Yukon.YukonProtocol.Contracts

''' <summary>
''' Sends a file transfer request and returns the host's parsed reply to the caller.
''' </summary>
Public Class TransferFile
    Inherits CommandWithReplyBase
    Implements ITransferAFile

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    ''' <summary>
    ''' BuildDocument turns the parameters into the JSON document, and the reply dictionary is
    ''' returned, so its keys reach the caller.
    ''' </summary>
    Public Function Execute(ByVal parameters As IdTupleDictionary) As IdTupleDictionary Implements ITransferAFile.Execute
        ' Same shape as initialize and finalize: header line, CRLF, then the parameters document.
        Dim commandTobeSend = "PUT /file/transfer" & vbCrLf & BuildDocument(parameters)
        Dim reply = CommandTransporter.SendAndReceive(commandTobeSend)
        Return ParseReplay(reply)
    End Function
End Class
