Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' Counterpart of StopTriggering, which differs from it only in the path sent.
''' </summary>
Public Class StartTriggering
    Inherits CommandWithReplyBase
    Implements IStartTriggering

    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    ''' <summary>
    ''' Sends a PUT without a body. Execute returns nothing, so a rejected command reaches the
    ''' caller only as the exception ParseReplay throws.
    ''' </summary>
    Public Sub Execute() Implements IStartTriggering.Execute
        ' Starts a manual recording. ParseReplay throws when the reply lacks "OK".
        Dim reply As String = CommandTransporter.SendAndReceive("PUT /measuring/trigger/start")
        ParseReplay(reply)
    End Sub

End Class
End Namespace
