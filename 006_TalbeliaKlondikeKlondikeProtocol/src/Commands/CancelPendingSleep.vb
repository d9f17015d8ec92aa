Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' Sends one fixed DELETE request that cancels a pending sleep state and checks the reply; it takes
''' no arguments and returns nothing.
''' </summary>
Public Class CancelPendingSleep
    Inherits CommandWithReplyBase
    Implements ICancelPendingSleep

    ''' <summary>
    ''' Only transport and parser are injected; the base always receives a fresh ThreadSleeper.
    ''' </summary>
    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Sub Execute() Implements ICancelPendingSleep.Execute
        ' Discards the parsed result; ParseReplay throws CommandErrorInReplyException when the
        ' reply lacks "OK".
        Dim reply As String = CommandTransporter.SendAndReceive("DELETE /system/state/sleeppending")
        ParseReplay(reply)
    End Sub

End Class
End Namespace
