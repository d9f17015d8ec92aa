' Reads the system state and returns it parsed. It uses one retry: an IOException caused by a
' PacketSizeParseException is logged and the command is resent after a pause, while other
' IOExceptions propagate.
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions

Public Class GetSystemState
    Inherits CommandWithReplyBase
    Implements IGetTheSystemState

    Private Const Command As String = "GET /system/state"
    Private Shared ReadOnly Log As New Logger(GetType(GetSystemState).FullName)

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Function Execute() As IdTupleDictionary Implements IGetTheSystemState.Execute
        ' Every path that reaches parsing has assigned this from a send, because the non-retry
        ' branch rethrows.
        Dim reply = ""
        Try
            reply = CommandTransporter.SendAndReceive(Command)
        Catch ex As IO.IOException
            If TypeOf ex.InnerException Is PacketSizeParseException Then
                Log.Log(LogLevel.Error, "Exception occurred", ex)
                reply = ResendCommand(Command)
            Else
                Throw
            End If
        End Try

        Return ParseReplay(reply)
    End Function
End Class
