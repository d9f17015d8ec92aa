Imports System.Globalization
Imports Talbelia.Yukon.YukonProtocol.Contracts

''' <summary>
''' Sends the given time to the host as a one-entry document under PUT /system/time.
''' </summary>
Public Class SetSystemTime
    Inherits CommandWithReplyBase
    Implements ISetTheSystemTime

    ''' <summary>
    ''' Key of the single entry in the time document.
    ''' </summary>
    Private Const TimeToken As String = "SysTime"

    Public Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply)
        MyBase.New(commandTransporter, replyParser, New ThreadSleeper)
    End Sub

    ''' <summary>
    ''' The format carries no offset or zone, so the host gets the clock reading as given, whatever
    ''' the DateTime's Kind.
    ''' </summary>
    Public Sub Execute(ByVal dateTime As DateTime) Implements ISetTheSystemTime.Execute
        ' The time goes as invariant ISO text, e.g. {"SysTime":"2024-01-31T13:05:00"}.
        Dim parameters As New IdTupleDictionary From {{TimeToken, dateTime.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture)}}
        Dim reply = CommandTransporter.SendAndReceive("PUT /system/time" & vbCrLf & BuildDocument(parameters))
        ParseReplay(reply)
    End Sub
End Class
