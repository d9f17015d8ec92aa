' Adds reply handling for commands that expect an answer. Subclasses send through the inherited
' transporter, then call ParseReplay, which rejects error replies before converting the parser's
' key-value result into an IdTupleDictionary. BuildDocument goes the other way and serialises data
' with the same parser. ResendCommand gives subclasses one delayed retry.
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts.Exceptions
Imports Obdedex.LogWrapper

Namespace Commands
Public MustInherit Class CommandWithReplyBase
    Inherits CommandBase
    Private Shared ReadOnly Log As New Logger(GetType(CommandWithReplyBase).FullName)

    Private ReadOnly Property _replyParser As IParseReply


    Protected Sub New(commandTransporter As ITransportCommands, replyParser As IParseReply, sleeper As ICanSleep)
        MyBase.New(commandTransporter)
        _replyParser = replyParser
        _sleeper = sleeper
    End Sub

    Private ReadOnly _sleeper As ICanSleep

    Protected Function ResendCommand(command As String) As String

        Log.Log(LogLevel.Info, "Trying to resend command...")

        ' Passes 100 to the injected sleeper before the single retry. Any exception from the
        ' resend goes to the caller.
        _sleeper.Sleep(100)

        Dim reply = CommandTransporter.SendAndReceive(command)

        Log.Log(LogLevel.Info, "Resending was successful")

        Return reply
    End Function

    Protected Function ParseReplay(reply As String) As IdTupleDictionary

        CheckIfReplyIsOk(reply)

        Return IdTupleDictionary.Convert(_replyParser.GetResults(reply))
    End Function

    Private Sub CheckIfReplyIsOk(reply As String)

        ' This is a case-sensitive substring test, so a reply that contains "OK" anywhere passes.
        ' Otherwise the reply is parsed only to attach its details to the exception.
        If Not reply.Contains("OK") Then
            Dim parsedData = New KeyValueDictionary
            Try
                parsedData = _replyParser.GetResults(reply)
            Catch ex As JsonParseException
                Log.Error("Json Parse Exception caught. Will be suppressed.", ex)
            End Try

            ' If the error reply is not valid JSON, the exception still carries the raw reply,
            ' with an empty dictionary.
            Throw New CommandErrorInReplyException(reply, IdTupleDictionary.Convert(parsedData))
        End If

    End Sub

    Protected Function BuildDocument(data As IdTupleDictionary) As String

        Return _replyParser.BuildDocument(KeyValueDictionaryConverter.Convert(data))

    End Function


End Class
End Namespace
