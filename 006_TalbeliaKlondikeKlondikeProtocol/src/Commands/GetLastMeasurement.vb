Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' Fetches the last cached measurement with one fixed GET, mirroring GetFirstMeasurement apart from
''' the path.
''' </summary>
Public Class GetLastMeasurement
    Inherits CommandWithReplyBase
    Implements IGetTheLastMeasurement

    ''' <summary>
    ''' Transport and parser are injected; a new ThreadSleeper is always passed to the base.
    ''' </summary>
    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Function Execute() As IdTupleDictionary Implements IGetTheLastMeasurement.Execute
        ' A reply without "OK" throws CommandErrorInReplyException instead of returning the
        ' measurement.
        Dim reply As String = CommandTransporter.SendAndReceive("GET /cache/measurements/last")
        Return ParseReplay(reply)
    End Function

End Class
End Namespace
