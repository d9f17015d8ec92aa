Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class UpdateMeasurementProfileLibrary
    Inherits CommandWithReplyBase
    Implements IUpdateMeasurementProfileLibrary

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Sub Execute() Implements IUpdateMeasurementProfileLibrary.Execute
        ' Makes the host load the profile library sent by the file transfer.
        Dim reply = CommandTransporter.SendAndReceive("PUT /measuring/profiles/library")
        ParseReplay(reply)
    End Sub
End Class
