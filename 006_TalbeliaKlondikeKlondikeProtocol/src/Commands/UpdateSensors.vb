Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
Public Class UpdateSensors
    Inherits CommandWithReplyBase
    Implements IUpdateSensors

    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Sub Execute() Implements IUpdateSensors.Execute
        ' Asks the device to look up its sensors again. ParseReplay throws when the reply lacks "OK".
        Dim reply As String = CommandTransporter.SendAndReceive("PUT /system/sensors")
        ParseReplay(reply)
    End Sub

End Class
End Namespace
