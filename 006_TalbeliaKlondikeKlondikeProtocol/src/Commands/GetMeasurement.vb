Imports System.Globalization
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' Fetches one cached measurement by id and returns the IdTupleDictionary parsed from the reply.
''' </summary>
Public Class GetMeasurement
    Inherits CommandWithReplyBase
    Implements IGetAMeasurement

    ''' <summary>
    ''' Only transport and parser are injected; the base gets a fresh ThreadSleeper.
    ''' </summary>
    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Function Execute(measurementId As Long) As IdTupleDictionary Implements IGetAMeasurement.Execute
        ' Invariant culture keeps the format independent of locale, e.g. id 7 gives "GET
        ' /cache/measurements/7".
        Dim command = String.Format(CultureInfo.InvariantCulture, "GET /cache/measurements/{0}", measurementId)

        ' The id is not range-checked, so any Long, for example 0, is sent as it is.
        Dim reply = CommandTransporter.SendAndReceive(command)

        Return ParseReplay(reply)
    End Function

End Class
End Namespace
