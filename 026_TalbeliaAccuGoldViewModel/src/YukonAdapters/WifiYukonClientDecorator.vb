' Wraps a Yukon session controller so that a Wi-Fi reachability check runs before the session is
' started. Start raises Connecting and pings the configured address up to three times. If the host
' answers, the wrapped controller starts; otherwise a DNS-based device scan decides which
' connection-error state to report. Any exception during this sequence is logged and reported as
' ConnectionErrorState. Stop delegates to the wrapped controller and clears the ping-monitoring
' flag.
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Astatine
Imports System.Threading
Imports Obdedex.LogWrapper

Namespace YukonAdapters
Public Class WifiYukonClientDecorator
    Implements IControlAYukonSession, IReportAYukonState, IDisposable

    Private Shared ReadOnly _log As New Logger(GetType(WifiYukonClientDecorator).FullName)

    Private ReadOnly _sessionController As IControlAYukonSession
    Private ReadOnly _wifiConnectionInfo As WifiConnectionInfo
    Private ReadOnly _pingSender As ISendPings
    Private ReadOnly _threadSleeper As ICanSleep
    Private ReadOnly _dnsServiceResolver As IResolveDnsServices
    Private _isMonitoringPings As Boolean
    Public Event StateChanged(sender As Object, e As YukonStateChangedEventArgs) Implements IReportAYukonState.StateChanged

    Public Sub New(
        ByVal sessionController As IControlAYukonSession,
        ByVal wifiConnectionInfo As WifiConnectionInfo)

        ' Supplies default ping, sleep and DNS implementations; the other constructor accepts them
        ' from outside.
        Me.New(sessionController, wifiConnectionInfo, New PingSender(600), New ThreadSleeper(), New DnsServiceResolver)
    End Sub

    Public Sub New(
        ByVal sessionController As IControlAYukonSession,
        ByVal wifiConnectionInfo As WifiConnectionInfo,
        ByVal pingSender As ISendPings,
        ByVal threadSleeper As ICanSleep,
        ByVal dnsServiceResolver As IResolveDnsServices)

        _sessionController = sessionController
        _wifiConnectionInfo = wifiConnectionInfo
        _pingSender = pingSender
        _threadSleeper = threadSleeper
        _dnsServiceResolver = dnsServiceResolver
    End Sub

    Public Sub Start() Implements IControlAYukonSession.Start
        Try
            RaiseEvent StateChanged(Me, New YukonStateChangedEventArgs(New ConnectingState))
            If IsHostReachable() Then
                StartMeasuringSession()
            Else
                HandleConnectionError()
            End If
        Catch ex As Exception
            _log.Log(LogLevel.Error, "Error while connecting via wifi", ex)
            RaiseEvent StateChanged(Me, New YukonStateChangedEventArgs(New ConnectionErrorState))
        Finally
            ' Clearing the flag here ends any running MonitorPings loop, whatever the outcome of
            ' Start.
            _isMonitoringPings = False
        End Try
    End Sub

    Public Sub [Stop]() Implements IControlAYukonSession.Stop
        _sessionController.Stop()
        _isMonitoringPings = False
    End Sub

    ''' <summary>
    ''' A ping that throws is logged and counted as a failure. After each failure the method sleeps
    ''' 500 ms, including after the third. For example, two failures and then a success give two
    ''' sleeps and return True.
    ''' </summary>
    Private Function IsHostReachable() As Boolean
        Dim attemptCount As Integer = 0
        Dim maxPingAttempts As Integer = 3
        Dim sleepBetweenPingsMilliSec As Integer = 500
        Dim isReachable As Boolean = False

        ' Modem can take dozens of seconds at the moment before respond to ping.
        While Not isReachable AndAlso attemptCount < maxPingAttempts
            Try
                isReachable = _pingSender.Ping(_wifiConnectionInfo.IPAddress)
            Catch ex As Exception
                _log.Log(LogLevel.Error, "Error while pinging host: " & _wifiConnectionInfo.IPAddress.ToString, ex)
            End Try

            If Not isReachable Then
                attemptCount += 1
                _threadSleeper.Sleep(sleepBetweenPingsMilliSec)
            End If
        End While

        Return isReachable
    End Function

    Private Sub StartMeasuringSession()
        _sessionController.Start()
    End Sub

    ''' <summary>
    ''' An unreachable host with no devices found by the scan is reported as no device found; if
    ''' devices are found, it is reported as a Wi-Fi connection error.
    ''' </summary>
    Private Sub HandleConnectionError()
        If Not AreAnyDevicesFound() Then
            RaiseEvent StateChanged(Me, New YukonStateChangedEventArgs(New WifiConnectionNoDeviceFoundErrorState()))
        Else
            RaiseEvent StateChanged(Me, New YukonStateChangedEventArgs(New WifiConnectionErrorState))
        End If
    End Sub

    Private Function AreAnyDevicesFound() As Boolean
        Dim deviceScanner As New YukonDeviceScanner(_dnsServiceResolver)
        ' The asynchronous scan is awaited synchronously, so Start blocks until it completes.
        Dim devices = deviceScanner.ScanAsync().GetAwaiter().GetResult()
        Return (devices.Count > 0)
    End Function
    'this function is used to check if the short ping is working, check debug log
    Private Sub MonitorPings()
        ' The flag keeps a second call from starting another loop; the loop runs until Start or
        ' Stop clears it.
        If _isMonitoringPings Then
            Exit Sub
        End If

        _isMonitoringPings = True
        While _isMonitoringPings
            Dim pingResult = _pingSender.GetPingTime(_wifiConnectionInfo.IPAddress)

            Dim sPingTime As String = CStr(pingResult) & " ms " & vbTab
            ' Times below 100 ms get an extra tab so the log columns line up.
            If pingResult < 100 Then sPingTime &= vbTab

            ' A negative ping time is logged as a timeout.
            If pingResult < 0 Then
                _log.Log(LogLevel.Error, "timeout" & vbTab)
            Else
                _log.Log(LogLevel.Debug, $"Ping Timing: {sPingTime}")
            End If

            Thread.Sleep(800)
        End While
    End Sub


    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then

        End If
        disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)

    End Sub
End Class
End Namespace
