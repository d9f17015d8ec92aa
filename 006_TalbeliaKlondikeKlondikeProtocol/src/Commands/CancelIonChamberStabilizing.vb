Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' Sends one fixed DELETE request to cancel zero stabilizing of the ion chamber and checks the
''' device reply.
''' </summary>
Public Class CancelIonChamberStabilizing
    Inherits CommandWithReplyBase
    Implements ICancelIonChamberStabilizing

    ''' <summary>
    ''' Callers inject only transport and parser; a new ThreadSleeper is always supplied to the
    ''' base.
    ''' </summary>
    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Sub Execute() Implements ICancelIonChamberStabilizing.Execute
        ' Discards the parsed result; ParseReplay throws CommandErrorInReplyException when the
        ' reply lacks "OK".
        Dim reply As String = CommandTransporter.SendAndReceive("DELETE /system/state/zerostabilizing")
        ParseReplay(reply)
    End Sub


End Class
End Namespace
