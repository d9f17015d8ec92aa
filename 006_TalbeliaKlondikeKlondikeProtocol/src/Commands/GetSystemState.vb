' Queries the system state with a fixed command and returns the parsed reply. It uses the same
' single retry as the preview command when the send fails with an IOException wrapping a
' PacketSizeParseException.
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeProtocol.Contracts.Exceptions
Imports System.IO

Namespace Commands
Public Class GetSystemState
    Inherits CommandWithReplyBase
    Implements IGetTheSystemState

    Private Const Command As String = "GET /system/state"
    Private Shared ReadOnly Log As New Logger(GetType(GetSystemState).FullName)

    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Function Execute() As IdTupleDictionary Implements IGetTheSystemState.Execute

        Dim reply As String = ""
        Try
            reply = CommandTransporter.SendAndReceive(Command)
        Catch ex As IOException
            If TypeOf ex.InnerException Is PacketSizeParseException Then

                Log.Log(LogLevel.Debug, "Exception occurred", ex)

                reply = ResendCommand(Command)
            Else
                Throw
            End If
        End Try

        ' A reply without "OK" throws CommandErrorInReplyException here, including a reply that
        ' came from the retry.
        Return ParseReplay(reply)
    End Function


End Class
End Namespace
