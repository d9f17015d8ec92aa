' Deletes one cached measurement by its id, then checks the reply through the base class and
' discards the parsed result.
Imports System.Globalization
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class DeleteMeasurement
    Inherits CommandWithReplyBase
    Implements IDeleteAMeasurement

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Sub Execute(ByVal measurementId As Long) Implements IDeleteAMeasurement.Execute
        ' Invariant culture keeps the number text independent of the current culture; for example,
        ' id 42 yields "DELETE /cache/measurements/42".
        Dim stringCommand = String.Format(CultureInfo.InvariantCulture, "DELETE /cache/measurements/{0}", measurementId)
        Dim reply = CommandTransporter.SendAndReceive(stringCommand)
        ParseReplay(reply)
    End Sub
End Class
