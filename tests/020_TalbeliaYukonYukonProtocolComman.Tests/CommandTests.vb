Imports System.IO
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions
Imports Xunit

''' <summary>
''' The reply rules every command rests on: "OK" means success, the JSON body becomes nested
''' IdTupleDictionaries, an error reply carries what could be parsed, and a garbled size prefix
''' is retried once.
''' </summary>
Public Class CommandTests

    ''' <summary>
    ''' Answers with the scripted replies (or throws the scripted exceptions) in turn and keeps
    ''' the commands it was sent.
    ''' </summary>
    Private Class ScriptedTransporter
        Implements ITransportCommands

        ''' <summary>
        ''' Every command text given to Send or SendAndReceive is appended here in call order, so
        ''' tests can check both what went out and how many attempts a retry made.
        ''' </summary>
        Public ReadOnly Sent As New List(Of String)
        ''' <summary>
        ''' Each scripted entry is either a string, returned as the reply text, or an Exception,
        ''' thrown from SendAndReceive. One entry is taken per SendAndReceive call, so a test
        ''' scripts one entry for each call it expects.
        ''' </summary>
        Private ReadOnly _replies As Queue(Of Object)

        Public Sub New(ParamArray replies As Object())
            _replies = New Queue(Of Object)(replies)
        End Sub

        ''' <summary>
        ''' Declared only to meet the interface; nothing here raises it.
        ''' </summary>
        Public Event ProgressChanged As EventHandler(Of ProgressChangedEventArgs) Implements IReportProgress.ProgressChanged

        ''' <summary>
        ''' The command is recorded before the reply is dequeued, so an attempt that ends in a
        ''' scripted exception still counts as sent. The retry test depends on that count.
        ''' </summary>
        Public Function SendAndReceive(command As String) As String Implements ITransportCommands.SendAndReceive
            Sent.Add(command)
            Dim reply = _replies.Dequeue()
            If TypeOf reply Is Exception Then Throw DirectCast(reply, Exception)
            Return CStr(reply)
        End Function

        Public Sub Send(command As String) Implements ITransportCommands.Send
            Sent.Add(command)
        End Sub

        Public Sub Close() Implements ITransportCommands.Close
        End Sub

        Public Sub Cancel() Implements ICanBeCanceled.Cancel
        End Sub
    End Class

    ''' <summary>
    ''' Looks up the command object by its interface type in the map the shared factory returns for
    ''' this transporter, so every command runs against the scripted transporter.
    ''' </summary>
    Private Shared Function Command(Of T)(transporter As ITransportCommands) As T
        Return DirectCast(CommandsFactory.Instance.GetCommands(transporter)(GetType(T)), T)
    End Function

    <Fact>
    Public Sub RepliesAreParsedAndErrorRepliesThrowWithWhatCouldBeParsed()
        ' Three replies for three Execute calls, in order: a success with a body, an error reply
        ' whose body parses, and an error reply whose body does not parse.
        Dim transporter As New ScriptedTransporter(
            "OK" & vbCrLf & "{""Results"":{""DgId"":3,""DgDateTime"":""2024-01-31T13:05:00"",""Sensors"":{""Ms"":[1,2]}}}",
            "ERROR" & vbCrLf & "{""ErrorCode"":404,""ErrorDescription"":""No measurement""}",
            "ERROR" & vbCrLf & "{ garbled")

        Dim results = DirectCast(Command(Of IGetAMeasurement)(transporter).Execute(3)("Results"), IdTupleDictionary)
        Dim notFound = Assert.Throws(Of CommandErrorInReplyException)(Function() Command(Of IGetAMeasurement)(transporter).Execute(4))
        Dim garbled = Assert.Throws(Of CommandErrorInReplyException)(Function() Command(Of IGetAMeasurement)(transporter).Execute(5))

        ' The id passed to Execute is appended to the measurement path, one request per call.
        Assert.Equal({"GET /cache/measurements/3", "GET /cache/measurements/4", "GET /cache/measurements/5"}, transporter.Sent)
        ' JSON whole numbers come back as Long, so 3L is compared. The date-time string comes back
        ' as a DateTime, and a JSON array comes back as an Object() of Longs.
        Assert.Equal(3L, results("DgId"))
        Assert.Equal(New DateTime(2024, 1, 31, 13, 5, 0), results("DgDateTime"))
        Assert.Equal({1L, 2L}, DirectCast(DirectCast(results("Sensors"), IdTupleDictionary)("Ms"), Object()).Cast(Of Long)())
        Assert.Equal(404L, notFound.Results("ErrorCode"))
        ' An unparsable error body still gives the same exception type, with an empty Results
        ' instead of a parse failure.
        Assert.Empty(garbled.Results)
    End Sub

    <Fact>
    Public Sub SettingsGoOutAsAJsonDocumentThatParsesBackToTheSameValues()
        Dim transporter As New ScriptedTransporter("OK")
        Dim settings As New IdTupleDictionary From {{"DgTriggerMode", "Manual"}, {"Roi", New IdTupleDictionary From {{"Start", 0.25}}}}

        Command(Of ISetSettings)(transporter).Execute(settings)

        ' The sent text is the request line, a CRLF, then the JSON body. Splitting into at most
        ' two parts keeps any CRLF inside the body intact.
        Dim lines = transporter.Sent.Single().Split({vbCrLf}, 2, StringSplitOptions.None)
        Assert.Equal("PUT /measuring/settings", lines(0))
        ' Parsing the body back with the protocol's own parser has to recover the nested
        ' dictionary as a JSON object with its Double value.
        Dim parsed = IdTupleDictionary.Convert(New Json.JsonParser().GetResults(lines(1)))
        Assert.Equal("Manual", parsed("DgTriggerMode"))
        Assert.Equal(0.25, DirectCast(parsed("Roi"), IdTupleDictionary)("Start"))
    End Sub

    <Fact>
    Public Sub AGarbledSizePrefixIsResentOnceOtherReadErrorsAreNot()
        ' The retry depends on the inner exception: an IOException that wraps a
        ' PacketSizeParseException counts as a garbled size prefix.
        Dim garbled = New IOException("read failed", New PacketSizeParseException("bad prefix"))
        Dim transporter As New ScriptedTransporter(garbled, "OK" & vbCrLf & "{""DigitizerState"":""Offline""}", New IOException("connection lost"))

        Assert.Equal("Offline", Command(Of IGetTheSystemState)(transporter).Execute()("DigitizerState"))
        ' The failed attempt plus one resend, which received the OK reply.
        Assert.Equal(2, transporter.Sent.Count)
        ' A plain IOException has no such inner exception, so it propagates after a single
        ' attempt, bringing the total to three.
        Assert.Throws(Of IOException)(Function() Command(Of IGetTheSystemState)(transporter).Execute())
        Assert.Equal(3, transporter.Sent.Count)
    End Sub

End Class
