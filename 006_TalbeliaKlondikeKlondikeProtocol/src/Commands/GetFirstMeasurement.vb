Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' Fetches the first cached measurement with one fixed GET; the result is the IdTupleDictionary
''' that ParseReplay builds from the reply.
''' </summary>
Public Class GetFirstMeasurement
    Inherits CommandWithReplyBase
    Implements IGetTheFirstMeasurement

    ''' <summary>
    ''' Transport and parser come from the caller; the ThreadSleeper is created here for the base.
    ''' </summary>
    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Function Execute() As IdTupleDictionary Implements Contracts.IGetTheFirstMeasurement.Execute
        ' A reply without "OK" throws CommandErrorInReplyException instead of returning the
        ' measurement.
        Dim reply As String = CommandTransporter.SendAndReceive("GET /cache/measurements/first")
        Return ParseReplay(reply)
    End Function

End Class
End Namespace
