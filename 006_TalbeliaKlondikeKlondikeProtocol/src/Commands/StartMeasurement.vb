Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
Public Class StartMeasurement
    Inherits CommandWithReplyBase
    Implements IStartMeasuring

    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Sub Execute() Implements IStartMeasuring.Execute
        ' Puts the device into measuring. ParseReplay throws when the reply lacks "OK".
        Dim reply As String = CommandTransporter.SendAndReceive("PUT /measuring/start")
        ParseReplay(reply)
    End Sub

End Class
End Namespace
