Imports System.Threading
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
Imports Talbelia.Klondike.KlondikeProtocol
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports Xunit

''' <summary>
''' The client joined as the program joins it (commands from the CommandsFactory, sequences from
''' the KlondikeSequenceFactory), over a scripted transport.
''' </summary>
Public Class KlondikeClientTests

    ''' <summary>
    ''' Hands itself out as the ICanSleep that DependencyFactory supplies, so anything sleeping
    ''' through that dependency in these tests waits only a few milliseconds.
    ''' </summary>
    Private Class ShortSleeperFactory
        Implements IAmADependencyFactory(Of ICanSleep), ICanSleep

        Public Function Create() As ICanSleep Implements IAmADependencyFactory(Of ICanSleep).Create
            Return Me
        End Function
        ''' <summary>
        ''' The non-generic Create returns the same instance as the generic one, so both routes
        ''' yield one sleeper.
        ''' </summary>
        Private Function CreateObject() As Object Implements IAmADependencyFactory.Create
            Return Me
        End Function
        Public Function GetGenericType() As Type Implements IAmADependencyFactory.GetGenericType
            Return GetType(ICanSleep)
        End Function
        Public Sub Sleep(milliseconds As Integer) Implements ICanSleep.Sleep
            ' Caps every wait at 5 ms: Sleep(1000) waits 5 ms, and Sleep(3) waits 3 ms.
            Thread.Sleep(Math.Min(milliseconds, 5))
        End Sub
    End Class

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own transport, reply
    ''' script and state list.
    ''' </summary>
    Private ReadOnly _transport As New ScriptedTransport
    ''' <summary>
    ''' Holds every state the client reports through StateChanged, in the order raised; the lock
    ''' keeps the handler and the test from touching the list at once.
    ''' </summary>
    Private ReadOnly _states As New List(Of KlondikeStateBase)

    ''' <summary>
    ''' Reset runs before Register, so each test starts from a reset factory plus the short sleeper.
    ''' </summary>
    Public Sub New()
        DependencyFactory.Reset()
        DependencyFactory.Register(New ShortSleeperFactory)
        ' Default successes for the three PUT commands; calling Answer again for one of them
        ' replaces its queue, as the refused start below does.
        For Each request In {"PUT /measuring/start", "PUT /system/time", "PUT /measuring/stop"}
            _transport.Answer(request, "200 OK")
        Next
    End Sub

    ''' <summary>
    ''' Subscribes before the test starts the client, so no state change is missed.
    ''' </summary>
    Private Function NewClient() As KlondikeClient
        Dim client As New KlondikeClient(_transport, New CommandsFactory())
        AddHandler client.StateChanged, Sub(sender, e)
                                            SyncLock _states
                                                _states.Add(e.State)
                                            End SyncLock
                                        End Sub
        Return client
    End Function

    <Fact>
    Public Sub ASessionConnectsReadsSettingsReceivesACachedMeasurementAndDisconnects()
        ' The bytes of two Single samples, 1.5 and -2.0, in base64; the client must turn Ch1 back
        ' into exactly these floats.
        Dim wave = Convert.ToBase64String(BitConverter.GetBytes(1.5F).Concat(BitConverter.GetBytes(-2.0F)).ToArray())
        ' The replies are used in turn and the last one repeats: ZeroRefine, then one cached
        ' measurement, then ZeroRefine on every later poll.
        _transport.Answer("GET /system/state", "200 OK {""DigitizerState"":""ZeroRefine""}", "200 OK {""CountOfCachedMeasurements"":1}", "200 OK {""DigitizerState"":""ZeroRefine""}")
        _transport.Answer("GET /measuring/settings", "200 OK {""Settings"":{""DgSamplesPerSecond"":1000}}")
        _transport.Answer("GET /system/descriptors", "200 OK {""Descriptors"":{""Dg"":{""DgNuggetVersion"":""1.0""}}}")
        ' Id 7 ties this entry to the DELETE and wave requests below, which the script answers
        ' only for 7.
        _transport.Answer("GET /cache/measurements/first", "200 OK {""Results"":{""DgId"":7,""Dose"":2.5}}")
        _transport.Answer("DELETE /cache/measurements/7", "200 OK")
        _transport.Answer("GET /cache/waves/7", "200 OK {""WaveData"":{""Waves"":{""Ch1"":""" & wave & """}}}")
        Dim client = NewClient()
        Dim settings As KlondikeSettingsChangedEventArgs = Nothing
        Dim measurement As KlondikeDataDictionary = Nothing
        Dim received As New ManualResetEventSlim
        AddHandler client.SettingsChanged, Sub(sender, e) settings = e
        AddHandler client.FinishedMeasurement, Sub(sender, e)
                                                   measurement = e.Results
                                                   received.Set()
                                               End Sub
        Dim session As New BackgroundKlondikeSessionController(client)

        ' Before Start, the client refuses SetSettings.
        Assert.Throws(Of CommandNotAllowedException)(Sub() client.SetSettings(New KlondikeDataDictionary))
        session.Start()
        Assert.True(received.Wait(5000))
        session.Stop()
        ' Polls up to 5 s for OfflineState rather than assuming Stop has already reached it.
        Assert.True(SpinWait.SpinUntil(Function() TypeOf client.State Is OfflineState, 5000))

        ' The JSON integer arrives as a Long, so Assert.Equal needs 1000L.
        Assert.Equal(1000L, settings.Settings("DgSamplesPerSecond"))
        Assert.Equal("1.0", DirectCast(settings.Descriptors("Dg"), KlondikeDataDictionary)("DgNuggetVersion"))
        Assert.Equal(2.5, measurement("Dose"))
        Assert.Equal({1.5F, -2.0F}, DirectCast(measurement("Waves"), KlondikeDataDictionary)("Ch1"))
        Dim sent = _transport.Sent
        Assert.Equal("PUT /measuring/start", sent(0))
        ' The time body differs on each run, so only its start is checked; the transport matches
        ' replies on the first line alone.
        Assert.StartsWith("PUT /system/time" & vbCrLf & "{""SysTime"":""", sent(1))
        Assert.Equal("PUT /measuring/stop", sent.Last())
        Assert.True(_transport.Closed)
        ' Distinct keeps each state type where it first appears, so only the order of the first
        ' four kinds of state is compared.
        Assert.Equal({GetType(ConnectingState), GetType(ConnectedState), GetType(ReadyState), GetType(RetrievingResultsState)},
                     _states.Select(Function(s) s.GetType()).Distinct().Take(4))
    End Sub

    <Fact>
    Public Sub ACachedMeasurementWhoseWavesFailToArriveStaysCached()
        ' The sequences run here without a client, so no state polling needs answers.
        _transport.Answer("GET /cache/measurements/first", "200 OK {""Results"":{""DgId"":7,""Dose"":2.5}}")
        _transport.Answer("DELETE /cache/measurements/7", "200 OK")
        _transport.Answer("GET /cache/waves/7", "500 Failure {""ErrorCode"":500}")
        Dim commands = New CommandsFactory().GetCommands(_transport)

        Dim sequence As New Sequences.GetFirstCachedMeasurementSequence(commands, New Sequences.GetPreviewWaveSequence(commands))
        ' Only that the failure surfaces matters, not its exception type.
        Assert.ThrowsAny(Of Exception)(Function() sequence.Execute())

        ' The waves did not arrive, so the DELETE was never sent.
        Assert.DoesNotContain("DELETE /cache/measurements/7", _transport.Sent)

        ' A measurement whose full waves are not found (USB) is still deleted.
        _transport.Answer("GET /cache/waves/7?SamplesToSend=All", "404 Not Found {""ErrorCode"":404}")
        ' The full wave sequence asks with SamplesToSend=All, a different first line that has its
        ' own scripted reply.
        Dim fullWaves As New Sequences.GetFirstCachedMeasurementSequence(commands, New Sequences.GetWaveSequence(commands))
        Assert.Throws(Of Exceptions.WaveNotFoundException)(Function() fullWaves.Execute())
        Assert.Contains("DELETE /cache/measurements/7", _transport.Sent)
    End Sub

    <Theory>
    <InlineData("{""DigitizerState"":""Error"",""DigitizerErrorId"":""NoSensorDetectedError""}", GetType(DigitizerErrorNoSensorsConnected))>
    <InlineData("{""SysSleepState"":""SleepImminent""}", GetType(SleepImminentState))>
    Public Sub ADeviceConditionEndsTheSessionInItsStateAfterStoppingTheDevice(state As String, expected As Type)
        _transport.Answer("GET /system/state", "200 OK " & state)

        Dim client = NewClient()
        ' The asserts follow Start with no wait, so the session has ended by the time Start
        ' returns.
        client.Start()

        Assert.IsType(expected, client.State)
        Assert.Equal("PUT /measuring/stop", _transport.Sent.Last())
        Assert.True(_transport.Closed)
    End Sub

    <Fact>
    Public Sub AStartTheDeviceRefusesEndsInACommunicationErrorWithoutPolling()
        _transport.Answer("PUT /measuring/start", "500 Failure {""ErrorCode"":500}")

        Dim client = NewClient()
        client.Start()

        Assert.IsType(Of CommunicationErrorState)(client.State)
        ' A refused start never reaches the state polling.
        Assert.DoesNotContain("GET /system/state", _transport.Sent)
    End Sub

End Class
