Imports Talbelia.Yukon.YukonProtocol.Contracts

''' <summary>
''' Header-only command: nothing follows PUT /system/sensors.
''' </summary>
Public Class UpdateSensors
    Inherits CommandWithReplyBase
    Implements IUpdateSensors

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        ' ThreadSleeper gives the base class its pause before a resend.
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Sub Execute() Implements IUpdateSensors.Execute
        ' Makes the host read the connected sensors again.
        Dim reply = CommandTransporter.SendAndReceive("PUT /system/sensors")
        ' The reply is parsed only for its check; any values it carries are discarded.
        ParseReplay(reply)
    End Sub
End Class
