Imports System.Globalization
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' Deletes one cached measurement chosen by id: builds the path from the id, sends it, then checks
''' the reply.
''' </summary>
Public Class DeleteMeasurement
    Inherits CommandWithReplyBase
    Implements IDeleteAMeasurement

    ''' <summary>
    ''' Only transport and parser are injected; the base gets a fresh ThreadSleeper.
    ''' </summary>
    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Sub Execute(measurementId As Long) Implements IDeleteAMeasurement.Execute
        ' Invariant culture keeps the format independent of the caller's locale, e.g. id 42 gives
        ' "DELETE /cache/measurements/42".
        Dim command = String.Format(CultureInfo.InvariantCulture, "DELETE /cache/measurements/{0}", measurementId)

        ' The reply is checked, but nothing is returned to the caller.
        Dim reply As String = CommandTransporter.SendAndReceive(command)
        ParseReplay(reply)
    End Sub

End Class
End Namespace
