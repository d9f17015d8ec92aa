' Requests a measurement's preview waves and parses the reply. This uses the waves path without
' the SamplesToSend query. It retries once when the transporter throws an IOException wrapping a
' PacketSizeParseException.
Imports System.Globalization
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeProtocol.Contracts.Exceptions
Imports System.IO

Namespace Commands
Public Class GetPreviewWaves
    Inherits CommandWithReplyBase
    Implements IGetThePreviewWavesOfAMeasurement

    Private Const Command As String = "GET /cache/waves/{0}"
    Private Shared ReadOnly Log As New Logger(GetType(GetPreviewWaves).FullName)

    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Function Execute(measurementId As Long) As IdTupleDictionary Implements IGetThePreviewWavesOfAMeasurement.Execute
        Dim reply As String = ""

        ' For id 7 this gives "GET /cache/waves/7". Invariant formatting keeps culture-specific
        ' grouping out of the number.
        Dim fullCommand As String = String.Format(CultureInfo.InvariantCulture, Command, measurementId)

        Try
            reply = CommandTransporter.SendAndReceive(fullCommand)
        Catch ex As IOException
            ' Only this inner exception starts the retry, and only once. Any other IOException is
            ' rethrown by the bare Throw, which keeps its stack trace.
            If TypeOf ex.InnerException Is PacketSizeParseException Then

                Log.Log(LogLevel.Debug, "Exception occurred", ex)

                reply = ResendCommand(fullCommand)
            Else
                Throw
            End If
        End Try


        Return ParseReplay(reply)
    End Function

End Class
End Namespace
