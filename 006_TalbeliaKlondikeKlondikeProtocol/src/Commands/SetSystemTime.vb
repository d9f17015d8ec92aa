Imports System.Globalization
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Commands
''' <summary>
''' The Date is written as it stands, whether Local, UTC or unspecified: no zone or offset goes with
''' it, and fractions of a second are dropped, so 13:05:00.750 is sent as 13:05:00.
''' </summary>
Public Class SetSystemTime
    Inherits CommandWithReplyBase
    Implements ISetTheSystemTime

    ''' <summary>
    ''' Key of the only entry in the document sent to /system/time.
    ''' </summary>
    Private Const TimeToken As String = "SysTime"

    Public Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper())
    End Sub

    Public Sub Execute(dateTime As Date) Implements ISetTheSystemTime.Execute
        ' The time goes as invariant ISO text, e.g. {"SysTime":"2024-01-31T13:05:00"}.
        ' ParseReplay throws when the reply lacks "OK".
        Dim time As New IdTupleDictionary From {{TimeToken, dateTime.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)}}
        Dim reply As String = CommandTransporter.SendAndReceive("PUT /system/time" & vbCrLf & BuildDocument(time))
        ParseReplay(reply)
    End Sub

End Class
End Namespace
