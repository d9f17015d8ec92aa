Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' Reads the measuring settings with one fixed GET and returns the IdTupleDictionary produced by
''' parsing the reply.
''' </summary>
Public Class GetSettings
    Inherits CommandWithReplyBase
    Implements IGetSettings

    ''' <summary>
    ''' A new ThreadSleeper is created here for the base; only transport and parser are injected.
    ''' </summary>
    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Function Execute() As IdTupleDictionary Implements IGetSettings.Execute
        ' A reply without "OK" throws CommandErrorInReplyException instead of returning settings.
        Dim reply As String = CommandTransporter.SendAndReceive("GET /measuring/settings")
        Return ParseReplay(reply)
    End Function

End Class
End Namespace
