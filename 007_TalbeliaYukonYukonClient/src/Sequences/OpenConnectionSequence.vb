' Brings a host connection into a known state by running five commands, each fetched from the
' shared dictionary by its interface type: open the connection, set the host clock, stop
' measuring, confirm the host is idle, then update sensors. The idle check reads the state string
' from the system-state result and maps it through DigitizerStateMap, retrying up to three times
' with a pause between tries. Idle-check failures always leave as DigitizerErrorException, while
' failures from the other four steps propagate unchanged.
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonClient.Contracts.Exceptions
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences
    Public Class OpenConnectionSequence
        Implements ICanBeExecuted

        Private Shared ReadOnly _log As Logger = New Logger(GetType(OpenConnectionSequence).FullName)
        Private Const DigitizerStateToken As String = "DigitizerState"

        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)
        Private ReadOnly _threadSleeper As ICanSleep
        ''' <summary>
        ''' Pause between failed idle checks, supplied by the caller and applied through the
        ''' injected sleeper.
        ''' </summary>
        Private ReadOnly _waitForIdleTime As TimeSpan

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand), threadSleeper As ICanSleep, waitForIdleTime As TimeSpan)
            _commands = commands
            _threadSleeper = threadSleeper
            _waitForIdleTime = waitForIdleTime
        End Sub

        ''' <summary>
        ''' Stopping measurement runs before the idle check, and sensors are updated only once the
        ''' host is confirmed idle; any exception stops the remaining steps.
        ''' </summary>
        Public Sub Execute() Implements ICanBeExecuted.Execute
            Connect()
            SetTime()
            StopRecording()
            AbortIfNotIdle()
            UpdateSensors()
        End Sub

        ''' <summary>
        ''' Keeps DigitizerErrorException as it is and wraps every other failure, such as a missing
        ''' command key, in a connection error.
        ''' </summary>
        Private Sub AbortIfNotIdle()
            Try
                AbortIfNotIdleAfterThreeChecksForIdle()
            Catch ex As DigitizerErrorException
                Throw
            Catch ex As Exception
                Throw New DigitizerErrorException(New ConnectionErrorState(), "Could not validate if host is idle - aborting...", ex)
            End Try
        End Sub

        Private Sub AbortIfNotIdleAfterThreeChecksForIdle()
            ' Counts 2, 1, 0, giving three attempts and at most two sleeps; with a 500 ms wait,
            ' about 1 s passes before the third failure is rethrown.
            For _loopIndex = 2 To 0 Step -1
                Try
                    CheckForIdleState()
                    _log.Log(LogLevel.Debug, "Validation successful that host is idle")
                    Exit For
                Catch defex As DigitizerErrorException
                    If _loopIndex > 0 Then
                        _log.Log(LogLevel.Warning, $"Error: {defex.Message} - retrying in {_waitForIdleTime.TotalMilliseconds}ms...")
                        _threadSleeper.Sleep(_waitForIdleTime)
                    Else
                        _log.Log(LogLevel.Error, $"Error: {defex.Message} - aborting")
                        Throw
                    End If
                End Try
            Next
        End Sub

        Private Sub CheckForIdleState()
            ' The indexer on the command dictionary throws KeyNotFoundException if no
            ' IGetTheSystemState command was registered.
            Dim state = CStr(TryCast(_commands(GetType(IGetTheSystemState)), IGetTheSystemState).Execute()(DigitizerStateToken))
            ' A state string absent from the map raises nothing and counts as idle.
            If DigitizerStateMap.Default.ContainsKey(state) Then
                Dim foundstate As YukonStateBase = DigitizerStateMap.Default(state)
                If TypeOf (foundstate) IsNot IdleState Then
                    Throw New DigitizerErrorException(New HostNotIdleOnConnectErrorState(), $"Expected idle host but connected to busy host ({foundstate})")
                End If
            End If
        End Sub

        Private Sub StopRecording()
            TryCast(_commands(GetType(IStopMeasuring)), IStopMeasuring).Execute()
        End Sub

        Private Sub SetTime()
            ' Sends the local wall-clock time, not UTC.
            TryCast(_commands(GetType(ISetTheSystemTime)), ISetTheSystemTime).Execute(DateTime.Now)
        End Sub

        Private Sub Connect()
            TryCast(_commands(GetType(IOpenTheConnection)), IOpenTheConnection).Execute()
        End Sub

        Private Sub UpdateSensors()
            TryCast(_commands(GetType(IUpdateSensors)), IUpdateSensors).Execute()
        End Sub
    End Class
End Namespace
