Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' Counterpart of StartTriggering, which differs from it only in the path sent.
''' </summary>
Public Class StopTriggering
    Inherits CommandWithReplyBase
    Implements IStopTriggering

    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    ''' <summary>
    ''' Like the start command, this sends a PUT without a body. A refusal surfaces only as
    ''' ParseReplay's exception, since Execute returns nothing.
    ''' </summary>
    Public Sub Execute() Implements IStopTriggering.Execute
        ' Ends a manual recording. ParseReplay throws when the reply lacks "OK".
        Dim reply As String = CommandTransporter.SendAndReceive("PUT /measuring/trigger/stop")
        ParseReplay(reply)
    End Sub

End Class
End Namespace
