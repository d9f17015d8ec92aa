Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
Public Class StopMeasurement
    Inherits CommandWithReplyBase
    Implements IStopMeasuring

    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Sub Execute() Implements IStopMeasuring.Execute
        ' Takes the device out of measuring. ParseReplay throws when the reply lacks "OK".
        Dim reply As String = CommandTransporter.SendAndReceive("PUT /measuring/stop")
        ParseReplay(reply)
    End Sub

End Class
End Namespace
