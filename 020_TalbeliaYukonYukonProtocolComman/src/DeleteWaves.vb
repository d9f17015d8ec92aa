' Deletes the cached waves of one measurement, leaving the measurement path untouched, then checks
' the reply and discards the parsed result.
Imports System.Globalization
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class DeleteWaves
    Inherits CommandWithReplyBase
    Implements IDeleteTheWavesOfAMeasurement

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Sub Execute(ByVal measurementId As Long) Implements IDeleteTheWavesOfAMeasurement.Execute
        ' Invariant culture keeps the id formatting culture-independent; for example, id 42 yields
        ' "DELETE /cache/waves/42".
        Dim stringCommand = String.Format(CultureInfo.InvariantCulture, "DELETE /cache/waves/{0}", measurementId)
        Dim reply = CommandTransporter.SendAndReceive(stringCommand)
        ParseReplay(reply)
    End Sub
End Class
