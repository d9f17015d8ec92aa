Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' Requests the system descriptors with one fixed GET and hands back whatever IdTupleDictionary the
''' reply parsing produces.
''' </summary>
Public Class GetDescriptors
    Inherits CommandWithReplyBase
    Implements IGetDescriptors

    ''' <summary>
    ''' Only transport and parser are injected; the base always gets a new ThreadSleeper.
    ''' </summary>
    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Function Execute() As IdTupleDictionary Implements IGetDescriptors.Execute
        ' A reply without "OK" throws CommandErrorInReplyException instead of returning
        ' descriptors.
        Dim reply As String = CommandTransporter.SendAndReceive("GET /system/descriptors")
        Return ParseReplay(reply)
    End Function

End Class
End Namespace
