' Fetches one cached measurement by id and returns its parsed fields as an IdTupleDictionary.
Imports System.Globalization
Imports Talbelia.Yukon.YukonProtocol.Contracts

Public Class GetMeasurement
    Inherits CommandWithReplyBase
    Implements IGetAMeasurement

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Function Execute(ByVal measurementId As Long) As IdTupleDictionary Implements IGetAMeasurement.Execute
        ' Invariant culture keeps the id text culture-independent; for example, id 42 yields "GET
        ' /cache/measurements/42".
        Dim stringCommand = String.Format(CultureInfo.InvariantCulture, "GET /cache/measurements/{0}", measurementId)
        Dim reply = CommandTransporter.SendAndReceive(stringCommand)
        Return ParseReplay(reply)
    End Function

End Class
