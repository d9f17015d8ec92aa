' Adds reply handling to CommandBase. A subclass sends a request through the transporter and
' passes the raw reply to ParseReplay. ParseReplay rejects a reply lacking "OK" and otherwise
' converts the parser's key-value results into an IdTupleDictionary. BuildDocument uses the same
' parser to turn outgoing parameters into a request body. ResendCommand gives subclasses one
' delayed retry.
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions

Public MustInherit Class CommandWithReplyBase
    Inherits CommandBase

    Private Shared ReadOnly Log As New Logger(GetType(CommandWithReplyBase).FullName)

    Private ReadOnly Property _replyParser As IParseReply

    Private ReadOnly _sleeper As ICanSleep

    Protected Sub New(ByVal commandTransporter As ITransportCommands, ByVal replyParser As IParseReply, ByVal sleeper As ICanSleep)
        MyBase.New(commandTransporter)
        _replyParser = replyParser
        _sleeper = sleeper
    End Sub

    ''' <summary>
    ''' Sleeps via the sleeper with 100 before sending the same command once more. A failure on this
    ''' second send is not caught here.
    ''' </summary>
    Protected Function ResendCommand(ByVal command As String) As String
        Log.Log(LogLevel.Info, "Trying to resend command...")
        _sleeper.Sleep(100)
        Dim reply = CommandTransporter.SendAndReceive(command)
        Log.Log(LogLevel.Info, "Resending was successful")
        Return reply
    End Function

    Protected Function ParseReplay(ByVal reply As String) As IdTupleDictionary
        CheckIfReplyIsOk(reply)
        Return IdTupleDictionary.Convert(_replyParser.GetResults(reply))
    End Function

    ''' <summary>
    ''' This is a plain substring test, so "OK" anywhere in the reply passes. On failure the reply
    ''' is still parsed so the exception can carry its fields; a JSON parse error is logged and an
    ''' empty dictionary is attached instead.
    ''' </summary>
    Private Sub CheckIfReplyIsOk(ByVal reply As String)
        If Not reply.Contains("OK") Then
            Dim dic = New KeyValueDictionary
            Try
                dic = _replyParser.GetResults(reply)
            Catch ex As JsonParseException
                Log.Error("Json Parse Exception caught. Will be suppressed.", ex)
            End Try
            Throw New CommandErrorInReplyException(reply, IdTupleDictionary.Convert(dic))
        End If
    End Sub

    Protected Function BuildDocument(ByVal data As IdTupleDictionary) As String
        Dim keyValueDictionary As KeyValueDictionary = KeyValueDictionaryConverter.Convert(data)
        Return _replyParser.BuildDocument(keyValueDictionary)
    End Function
End Class
