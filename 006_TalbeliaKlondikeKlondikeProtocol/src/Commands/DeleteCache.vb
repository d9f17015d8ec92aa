Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' Sends DELETE on the bare cache path, with no id or subpath, and validates the reply.
''' </summary>
Public Class DeleteCache
    Inherits CommandWithReplyBase
    Implements IClearTheMeasurementCache

    ''' <summary>
    ''' A new ThreadSleeper is created for the base here rather than injected.
    ''' </summary>
    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Sub Execute() Implements IClearTheMeasurementCache.Execute
        ' Clears the measurement cache. ParseReplay throws when the reply lacks "OK".
        Dim reply As String = CommandTransporter.SendAndReceive("DELETE /cache")
        ParseReplay(reply)
    End Sub

End Class
End Namespace
