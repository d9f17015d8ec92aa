Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
Public Class SetSettings
    Inherits CommandWithReplyBase
    Implements ISetSettings

    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Sub Execute(settings As IdTupleDictionary) Implements ISetSettings.Execute
        ' Header line, CRLF, then the settings document. ParseReplay throws when the reply lacks "OK".
        Dim reply As String = CommandTransporter.SendAndReceive("PUT /measuring/settings" & vbCrLf & BuildDocument(settings))
        ParseReplay(reply)
    End Sub

End Class
End Namespace
