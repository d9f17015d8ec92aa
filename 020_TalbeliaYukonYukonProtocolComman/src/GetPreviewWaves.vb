' Fetches the preview waves of one measurement with a plain GET, which carries no SamplesToSend or
' Chunk options. If the send fails with an IOException wrapping a PacketSizeParseException, the
' error is logged and the command is resent once after a short sleep. Any other IOException is
' rethrown unchanged.
Imports System.Globalization
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions

Public Class GetPreviewWaves
    Inherits CommandWithReplyBase
    Implements IGetThePreviewWavesOfAMeasurement

    Private Const Command As String = "GET /cache/waves/{0}"

    Private Shared ReadOnly Log As New Logger(GetType(GetPreviewWaves).FullName)

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    Public Function Execute(ByVal measurementId As Long) As IdTupleDictionary Implements IGetThePreviewWavesOfAMeasurement.Execute
        Dim reply As String = ""
        Dim stringCommand = String.Format(CultureInfo.InvariantCulture, Command, measurementId)
        Try
            reply = CommandTransporter.SendAndReceive(stringCommand)
        Catch ex As IO.IOException
            ' Only this inner cause triggers the retry, and a second failure inside ResendCommand
            ' escapes to the caller.
            If TypeOf ex.InnerException Is PacketSizeParseException Then
                Log.Log(LogLevel.Error, "Exception occurred", ex)
                reply = ResendCommand(stringCommand)
            Else
                Throw
            End If
        End Try

        Return ParseReplay(reply)
    End Function
End Class
