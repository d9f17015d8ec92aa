' Wraps a measuring-session controller so that the device is reached over wifi before the session
' starts, reporting each step through StateChanged. Start runs synchronously on the caller's
' thread. It pings the device and only on failure creates the wifi connection, checks the adapter
' and current network, scans, joins the one matching network and waits on WifiLoadDecreaser before
' starting the session. A Stop from another thread sets _stopPending, which the join path checks
' after each slow step, and cancels the connection and the load decreaser. Any exception in Start
' is logged and reported as WifiAutoJoinFailedErrorState.
Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeWifi.Contracts

Public Class WifiKlondikeClientProxy
    Implements IControlAKlondikeSession, IReportAKlondikeState, IDisposable
    Private Shared ReadOnly _log As Logger = New Logger(GetType(WifiKlondikeClientProxy).FullName)

    Public Event StateChanged As EventHandler(Of KlondikeStateChangedEventArgs) Implements IReportAKlondikeState.StateChanged

    Private ReadOnly _sessionController As IControlAKlondikeSession
    Private ReadOnly _wifiConnectionInfo As WifiConnectionInfo
    Private ReadOnly _pingSender As ISendKlondikePings
    Private ReadOnly _loadDecreaser As WifiLoadDecreaser
    Private _wifiConnectionFactory As ICreateAWifiConnection
    Private _wifiConnection As IAmAKlondikeWifi
    ''' <summary>
    ''' Set by Stop and read during the join path. Start clears it both on entry and in its Finally,
    ''' so a Stop affects only the attempt in progress.
    ''' </summary>
    Private _stopPending As Boolean
    ''' <summary>
    ''' Loop flag for MonitorPings; both Stop and Start's Finally clear it, which ends that loop.
    ''' </summary>
    Private _isMonitoringPings As Boolean
    Private disposedValue As Boolean

    Public Sub New(
            ByVal sessionController As IControlAKlondikeSession,
            ByVal wifiConnectionInfo As WifiConnectionInfo)
        ' The defaults are a 300 ms ping timeout, plus 10000 and 500, which are handed to
        ' WifiLoadDecreaser as its timeout and sleep interval.
        Me.New(
            sessionController,
            New WifiConnectionFactory(),
            wifiConnectionInfo,
            New KlondikePingSender(300),
            10000,
            500)
    End Sub

    Public Sub New(
            ByVal sessionController As IControlAKlondikeSession,
            ByVal wifiConnectionFactory As ICreateAWifiConnection,
            ByVal wifiConnectionInfo As WifiConnectionInfo,
            ByVal pingSender As ISendKlondikePings,
            ByVal loadDecreaseTimeout As Integer,
            ByVal loadDecreaseSleepInterval As Integer)


        ' The load decreaser gets the same ping sender, so one sender drives both the reachability
        ' check and the load wait.
        _loadDecreaser = New WifiLoadDecreaser(loadDecreaseTimeout, loadDecreaseSleepInterval, pingSender)
        _sessionController = sessionController
        _pingSender = pingSender
        _wifiConnectionFactory = wifiConnectionFactory
        _wifiConnectionInfo = wifiConnectionInfo
    End Sub

    Public Sub Start() Implements IControlAKlondikeSession.Start
        Try
            _stopPending = False
            _loadDecreaser.Reset()
            RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(New ScanningForWifiState))

            ' A device that already answers a ping is reachable, so no wifi work is done and the
            ' session starts at once.
            If _pingSender.Ping(_wifiConnectionInfo.KlondikeIPAddress) Then
                StartMeasuringSession()
            Else
                ' The wifi connection is created lazily here, which is why Stop and Dispose must
                ' tolerate it still being Nothing.
                InitWifiConnectionIfNotAlready()
                If _wifiConnection.IsWifiAdapterAvailable Then
                    ' Being on a network that matches a prefix counts as connected even though the
                    ' ping failed, so the session starts without rejoining.
                    If _wifiConnection.IsConnected(_wifiConnectionInfo.SsidPrefixes) Then
                        StartMeasuringSession()
                    Else
                        ConnectToWifiAndStartSession()
                    End If
                Else
                    RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(New NoWifiAdapterAvailableErrorState))
                End If
            End If
        Catch e As Exception
            ' Exceptions never propagate to the caller; each becomes WifiAutoJoinFailedErrorState
            ' after logging.
            _log.Log(LogLevel.EXC, "Error while connecting via wifi", e)
            RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(New WifiAutoJoinFailedErrorState))
        Finally
            ' These resets run after success, exception or Stop alike, so the next Start begins
            ' from a clean state.
            _stopPending = False
            _isMonitoringPings = False
            _loadDecreaser.Reset()
        End Try
    End Sub

    Private Sub InitWifiConnectionIfNotAlready()
        If _wifiConnection Is Nothing Then
            _wifiConnection = _wifiConnectionFactory.Create
        End If
    End Sub

    Private Sub ConnectToWifiAndStartSession()
        RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(New ScanningForWifiState))
        ' Scanning can take time, so _stopPending is checked right after it; a Stop during the
        ' scan yields OfflineState.
        Dim numberOfWifis As Integer = _wifiConnection.AvailableKlondikeWifisCount(_wifiConnectionInfo.SsidPrefixes)
        If _stopPending Then
            RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(New OfflineState))
        ElseIf numberOfWifis = 1 Then
            RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(New JoiningWifiState))
            _wifiConnection.Connect(_wifiConnectionInfo.SsidPrefixes, _wifiConnectionInfo.Password)

            ' The load wait runs only if the join succeeded. The connection and the stop flag are
            ' then checked again, because a Stop or a dropped link can happen during the wait.
            If _wifiConnection.IsConnected(_wifiConnectionInfo.SsidPrefixes) Then
                WaitForLoadDecrease()
            End If

            If Not _stopPending Then
                If _wifiConnection.IsConnected(_wifiConnectionInfo.SsidPrefixes) Then
                    StartMeasuringSession()
                Else
                    RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(New WifiAutoJoinFailedErrorState))
                End If
            Else 'Stop called while wifi was still being joined
                RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(New OfflineState))
            End If
        ElseIf numberOfWifis > 1 Then
            RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(New MoreThanOneWifiFoundErrorState))
        Else
            RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(New WifiNotFoundErrorState))
        End If
    End Sub

    Public Sub [Stop]() Implements IControlAKlondikeSession.Stop
        _stopPending = True
        ' There is nothing to cancel if Start never needed wifi.
        If Not _wifiConnection Is Nothing Then
            _wifiConnection.Cancel()
        End If
        ' The session controller is stopped whether or not a session was started.
        _sessionController.Stop()
        _isMonitoringPings = False
        _loadDecreaser.Stop()
    End Sub

    Private Sub StartMeasuringSession()
        _sessionController.Start()
    End Sub

    Private Sub WaitForLoadDecrease()
        ' The handler is removed in Finally so a failed wait leaves no subscription behind.
        ' Without this, each later Start would add another handler, and on the third Start every
        ' event would be relayed three times.
        AddHandler _loadDecreaser.StateChanged, AddressOf OnLoadDecreaserStateChanged
        Try
            _loadDecreaser.WaitForWifiLoadDecrease(_wifiConnectionInfo.KlondikeIPAddress)
        Finally
            RemoveHandler _loadDecreaser.StateChanged, AddressOf OnLoadDecreaserStateChanged
        End Try
    End Sub

    ''' <summary>
    ''' Re-raises the load decreaser's state changes with the proxy as sender, so listeners
    ''' subscribe only to the proxy.
    ''' </summary>
    Private Sub OnLoadDecreaserStateChanged(sender As Object, e As KlondikeStateChangedEventArgs)
        RaiseEvent StateChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Logs ping round trips every 800 ms until the flag is cleared. A call made while the loop
    ''' runs returns at once.
    ''' </summary>
    Private Sub MonitorPings()
        If Not _isMonitoringPings Then
            _isMonitoringPings = True
            While _isMonitoringPings
                Dim timing As Integer = _pingSender.GetPingTime(_wifiConnectionInfo.KlondikeIPAddress)
                Dim output As String = timing & " ms " & vbTab
                ' Timings under 100 ms get an extra tab to line up log columns. A negative timing,
                ' the -1 from GetPingTime, is logged as a timeout instead.
                If timing < 100 Then
                    output &= vbTab
                End If
                If timing < 0 Then
                    _log.Log(LogLevel.EXC, "timeout" & vbTab)
                Else
                    _log.Log(LogLevel.DEBUG1, String.Format("Ping Timing: {0}", output))
                End If
                Threading.Thread.Sleep(800)
            End While
        End If
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Disposes and drops only the lazily created wifi connection and detaches the
                ' relay handler; the injected session controller is not disposed here.
                If _wifiConnection IsNot Nothing Then
                    _wifiConnection.Dispose()
                    _wifiConnection = Nothing
                End If

                If _loadDecreaser IsNot Nothing Then
                    RemoveHandler _loadDecreaser.StateChanged, AddressOf OnLoadDecreaserStateChanged
                End If
            End If
            Me.disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
End Class
