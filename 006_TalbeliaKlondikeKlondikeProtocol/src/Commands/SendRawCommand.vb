' Sends caller-supplied text unchanged and returns the raw reply. It skips the OK check, parsing
' and retry, so the parser passed in is not used here.
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
Public Class SendRawCommand
    Inherits CommandWithReplyBase
    Implements ISendARawCommand

    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Function Execute(command As String) As String Implements ISendARawCommand.Execute
        Return CommandTransporter.SendAndReceive(command)
    End Function

End Class
End Namespace
