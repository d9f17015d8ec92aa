Imports System.IO
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts.Exceptions
Imports Xunit

Public Class CommandsTests

    Private ReadOnly _transport As New ScriptedTransport
    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets a fresh ScriptedTransport and
    ''' its own set of commands built on it.
    ''' </summary>
    Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand) = New CommandsFactory().GetCommands(_transport)

    Private Function Command(Of T)() As T
        ' If the factory made no command for T, the dictionary lookup throws KeyNotFoundException.
        Return DirectCast(_commands(GetType(T)), T)
    End Function

    <Fact>
    Public Sub CommandsSendTheirRequestAndParseTheJsonReply()
        ' Replies have the status on the first line and the JSON body after CR LF, and the
        ' transport matches on the command alone.
        _transport.Answer("GET /system/state", "200 OK" & vbCrLf & "{""DigitizerState"":""Ready"",""CountOfCachedMeasurements"":2,""RealTimeResults"":{""DgId"":7,""Dose"":1.5,""Channels"":[1,2]}}")
        _transport.Answer("PUT /measuring/settings", "200 OK")
        _transport.Answer("DELETE /cache/measurements/42", "200 OK")

        Dim state = Command(Of IGetTheSystemState)().Execute()
        Command(Of ISetSettings)().Execute(New IdTupleDictionary From {{"Dg", New IdTupleDictionary From {{"DgSamplesPerSecond", 1000}}}})
        Command(Of IDeleteAMeasurement)().Execute(42)
        Command(Of ICloseTheConnection)().Execute()

        ' Commands without a body are sent as a single line, the settings body follows CR LF as
        ' compact JSON, and closing sends no command through SendAndReceive.
        Assert.Equal({"GET /system/state", "PUT /measuring/settings" & vbCrLf & "{""Dg"":{""DgSamplesPerSecond"":1000}}", "DELETE /cache/measurements/42"}, _transport.Sent)
        Assert.True(_transport.Closed)
        Assert.Equal("Ready", state("DigitizerState"))
        ' JSON integers come back as Long, fractions as Double, nested objects as
        ' IdTupleDictionary and arrays as Object arrays of Long.
        Assert.Equal(2L, state("CountOfCachedMeasurements"))
        Dim results = Assert.IsType(Of IdTupleDictionary)(state("RealTimeResults"))
        Assert.Equal(1.5, results("Dose"))
        Assert.Equal(New Object() {1L, 2L}, results("Channels"))
    End Sub

    <Fact>
    Public Sub ARequestTheDeviceRefusesThrowsWithTheReplyAndItsParsedFields()
        _transport.Answer("GET /cache/measurements/first", "404 Not Found" & vbCrLf & "{""ErrorCode"":404}")
        ' This error reply has no CR LF before its body, and the body is not valid JSON.
        _transport.Answer("GET /cache/measurements/last", "500 Failure {broken")

        Dim refused = Assert.Throws(Of CommandErrorInReplyException)(Sub() Command(Of IGetTheFirstMeasurement)().Execute())
        ' A refused request still parses its JSON body into Results, where the numeric error code
        ' is a Long.
        Assert.Equal(404L, refused.Results("ErrorCode"))

        ' An error body that is no JSON still gives the command error, with no fields.
        Dim unreadable = Assert.Throws(Of CommandErrorInReplyException)(Sub() Command(Of IGetTheLastMeasurement)().Execute())
        Assert.Equal("500 Failure {broken", unreadable.Reply)
        Assert.Empty(unreadable.Results)
    End Sub

    <Fact>
    Public Sub TheStateIsAskedOnceMoreAfterAReplyWithoutReadableSizeOnlyThen()
        Dim calls = 0
        _transport.Replies("GET /system/state") = Function()
                                                      calls += 1
                                                      ' Only the first call fails, with an IOException
                                                      ' whose inner exception is PacketSizeParseException,
                                                      ' and the command must try once more and return the
                                                      ' second reply.
                                                      If calls = 1 Then Throw New IOException("size", New PacketSizeParseException())
                                                      Return "200 OK {""DigitizerState"":""Ready""}"
                                                  End Function
        ' The second reply has its JSON on the status line, with no CR LF, and it still parses.
        Assert.Equal("Ready", Command(Of IGetTheSystemState)().Execute()("DigitizerState"))
        Assert.Equal(2, calls)

        _transport.Replies("GET /system/state") = Function()
                                                      ' An IOException without a PacketSizeParseException
                                                      ' inside is passed straight to the caller, with no
                                                      ' retry.
                                                      Throw New IOException("connection lost")
                                                  End Function
        Assert.Throws(Of IOException)(Sub() Command(Of IGetTheSystemState)().Execute())
    End Sub

    <Fact>
    Public Sub TheFullWaveDownloadReportsTheTransportProgressOnlyWhileItRuns()
        Dim progress As New List(Of Double)
        Dim download = Command(Of IGetTheFullWavesOfAMeasurement)()
        AddHandler download.ProgressChanged, Sub(sender, e) progress.Add(e.Progress)
        _transport.Replies("GET /cache/waves/7?SamplesToSend=All") = Function()
                                                                         ' Progress raised by the transport while Execute
                                                                         ' runs is passed on through the command's
                                                                         ' ProgressChanged event.
                                                                         _transport.RaiseProgress(0.5)
                                                                         Return "200 OK {""WaveData"":{""Waves"":{}}}"
                                                                     End Function

        Dim waves = download.Execute(7)
        ' Progress raised after Execute has returned must not reach the command's listeners, which
        ' is why only 0.5 is recorded.
        _transport.RaiseProgress(0.9)

        Assert.Equal({0.5}, progress)
        Assert.True(waves.ContainsKey("WaveData"))
    End Sub

End Class
