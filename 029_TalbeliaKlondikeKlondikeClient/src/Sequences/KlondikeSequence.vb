' Polls a Klondike device one step at a time. Each Execute call either runs one queued request or
' polls the device state and turns the returned tuples into events. The public request methods
' only set flags and store parameters, and Execute consumes those flags in a fixed priority order,
' so a request takes effect only when the caller keeps calling Execute. A state poll first raises
' battery and trigger-mode data, then handles at most one of power-off, sleep, cached measurements
' or digitizer state. Digitizer handling compares each new state with the previous one to raise
' state changes, fetch settings after calibration and follow real-time exposures by their id. IO,
' socket and timeout failures become a reconnecting state and a pause, and other failures
' propagate to the caller.
Imports System.IO
Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Sequences
''' <summary>
''' Keeps one injected collaborator per device operation and chooses which one runs on each Execute
''' call and which events follow from its result.
''' </summary>
Public Class KlondikeSequence
    Implements IAmAKlondikeSequence

    Private Shared ReadOnly Log As Logger = New Logger(GetType(KlondikeSequence).FullName)
    ''' <summary>
    ''' Keys read from the tuple dictionary returned by the state poll; the real-time results key
    ''' holds a nested tuple dictionary, not a single value.
    ''' </summary>
    Private Const DigitizerStateToken As String = "DigitizerState"
    Private Const DigitizerErrorIdToken As String = "DigitizerErrorId"
    Private Const CountOfCachedMeasurementsToken As String = "CountOfCachedMeasurements"
    Private Const RealTimeResultsToken As String = "RealTimeResults"

    ''' <summary>
    ''' System-level keys from the same poll result, which are regrouped into the battery,
    ''' sleep-time and trigger-mode events.
    ''' </summary>
    Private Const SleepStateToken As String = "SysSleepState"
    Private Const BatteryChargeToken As String = "SysBatteryCharge"
    Private Const BatteryLevelToken As String = "SysBatteryLevel"
    Private Const BatteryIsChargingToken As String = "SysBatteryIsCharging"
    Private Const BatteryHasErrorToken As String = "SysBatteryHasError"
    Private Const WasPowerButtonPressedToken As String = "SysWasPowerButtonPressed"
    Private Const SecondsUntilSleepingToken As String = "SysSecondsUntilSleeping"
    Private Const TriggerModeToken As String = "DgTriggerMode"

    'State events
    Public Event StateChanged As EventHandler(Of KlondikeStateChangedEventArgs) Implements IProvideKlondikeState.StateChanged
    Public Event NewExposureStarted As EventHandler(Of KlondikeDataEventArgs) Implements IProvideKlondikeState.NewExposureStarted
    Public Event RealTimeValuesUpdated As EventHandler(Of KlondikeDataEventArgs) Implements IProvideKlondikeState.RealTimeValuesUpdated
    Public Event FinishedMeasurement As EventHandler(Of KlondikeDataEventArgs) Implements IProvideKlondikeState.FinishedMeasurement

    'Settings events
    Public Event SettingsChanged As EventHandler(Of KlondikeSettingsChangedEventArgs) Implements IProvideKlondikeSettings.SettingsChanged

    'Full resolution wf events
    Public Event FullResolutionWaveAvailable As EventHandler(Of FullResolutionWaveAvailableEventArgs) Implements IProvideKlondikeData.FullResolutionWaveAvailable
    Public Event FullResolutionWaveMissing As EventHandler(Of FullResolutionWaveMissingEventArgs) Implements IProvideKlondikeData.FullResolutionWaveMissing
    Public Event FullResolutionWaveDownloadProgressChanged As EventHandler(Of FullResolutionWaveDownloadProgressChangedEventArgs) Implements IProvideKlondikeData.FullResolutionWaveDownloadProgressChanged

    'Nugget singals events
    Public Event BatteryDataChanged As EventHandler(Of KlondikeDataEventArgs) Implements IProvideKlondikeData.BatteryDataChanged
    Public Event PendingSleepTimeDataChanged As EventHandler(Of KlondikeDataEventArgs) Implements IProvideKlondikeData.PendingSleepTimeDataChanged
    Public Event TriggerModeDataChanged As EventHandler(Of KlondikeDataEventArgs) Implements IProvideKlondikeData.TriggerModeDataChanged

    ''' <summary>
    ''' Passed unchanged to the sleeper after each handled communication exception, which throttles
    ''' the caller's retry loop.
    ''' </summary>
    Private ReadOnly _waitTimeForReconnectAfterException As Integer
    Private ReadOnly _threadSleeper As ICanSleep
    Private ReadOnly _getStateSequence As ICanBeExecutedWithResult(Of IdTupleDictionary)
    Private ReadOnly _getCachedMeasurementSequence As ICanBeExecutedWithResult(Of IdTupleDictionary)
    Private ReadOnly _getSettingsSequence As ICanBeExecutedWithResult(Of KlondikeSettingsChangedEventArgs)
    Private ReadOnly _setSettingsSequence As ICanBeExecutedWithParameter(Of KlondikeDataDictionary)
    Private ReadOnly _skipZeroStabilizingSequence As ICanBeExecuted
    Private ReadOnly _getCachedFullResolutionWaveSequence As ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary)
    Private ReadOnly _cancelGetCachedFullResolutionWaveSequence As Contracts.ICanBeCanceled
    Private ReadOnly _cachedFullResolutionWaveDownloadProgressChangedSequence As IReportProgress
    Private ReadOnly _startSequence As ICanBeExecuted
    Private ReadOnly _cancelPendingSleepSequence As ICanBeExecuted
    Private ReadOnly _manualStartRecordingSequence As ICanBeExecuted
    Private ReadOnly _manualStopRecordingSequence As ICanBeExecuted
    ''' <summary>
    ''' Most recent real-time result set. Nothing means no exposure has been seen since Reset, so
    ''' the next results always start a new exposure.
    ''' </summary>
    Private _lastRealTimeResults As KlondikeDataDictionary
    ''' <summary>
    ''' Previous mapped digitizer state, compared by type to detect transitions. It is Nothing after
    ''' Reset, and because TypeOf Nothing Is X is False, the first state after Reset always counts
    ''' as a transition.
    ''' </summary>
    Private _lastState As KlondikeStateBase
    ''' <summary>
    ''' Request flags set by the public methods and cleared by the matching private handler, which
    ''' runs on a later Execute call.
    ''' </summary>
    Private _skipZeroStabilizingIsPending As Boolean
    Private _getSettingsIsPending As Boolean
    Private _setSettingsIsPending As Boolean
    Private _pendingSettings As KlondikeDataDictionary
    Private _downloadingFullResolutionWaveIsPending As Boolean
    ''' <summary>
    ''' Holds -1 while no download is requested; it is reset to -1 after every download attempt.
    ''' </summary>
    Private _pendingFullResolutionWaveDownloadMeasurementId As Integer
    Private _cancelPendingSleepIsPending As Boolean
    Private _startRecordingIsPending As Boolean
    Private _stopRecordingIsPending As Boolean

    ''' <summary>
    ''' Only stores the collaborators. Reset then sets the flags, so a new instance fetches settings
    ''' on its first qualifying state transition.
    ''' </summary>
    Public Sub New(getStateSequence As ICanBeExecutedWithResult(Of IdTupleDictionary),
                   getCachedMeasurementSequence As ICanBeExecutedWithResult(Of IdTupleDictionary),
                   getSettingsSequence As ICanBeExecutedWithResult(Of KlondikeSettingsChangedEventArgs),
                   setSettingsSequence As ICanBeExecutedWithParameter(Of KlondikeDataDictionary),
                   skipZeroStabilizingSequence As ICanBeExecuted,
                   cancelPendingSleepSequence As ICanBeExecuted,
                   getCachedFullResolutionWaveSequence As ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary),
                   cancelGetCachedFullResolutionWaveSequence As Contracts.ICanBeCanceled,
                   cachedFullResolutionWaveDownloadProgressChangedSequence As IReportProgress,
                   startSequence As ICanBeExecuted,
                   manualStartSequence As ICanBeExecuted,
                   manualStopSequence As ICanBeExecuted,
                   waitTimeForReconnectAfterException As Integer,
                   threadSleeper As ICanSleep)
        _getStateSequence = getStateSequence
        _getCachedMeasurementSequence = getCachedMeasurementSequence
        _getSettingsSequence = getSettingsSequence
        _setSettingsSequence = setSettingsSequence
        _skipZeroStabilizingSequence = skipZeroStabilizingSequence
        _getCachedFullResolutionWaveSequence = getCachedFullResolutionWaveSequence
        _cancelGetCachedFullResolutionWaveSequence = cancelGetCachedFullResolutionWaveSequence
        _cachedFullResolutionWaveDownloadProgressChangedSequence = cachedFullResolutionWaveDownloadProgressChangedSequence
        _waitTimeForReconnectAfterException = waitTimeForReconnectAfterException
        _startSequence = startSequence
        _cancelPendingSleepSequence = cancelPendingSleepSequence
        _manualStartRecordingSequence = manualStartSequence
        _manualStopRecordingSequence = manualStopSequence
        _threadSleeper = threadSleeper
        Reset()
    End Sub

    Public Sub Reset() Implements IAmAKlondikeSequence.Reset
        _lastRealTimeResults = Nothing
        _lastState = Nothing
        _skipZeroStabilizingIsPending = False
        ' Starts as True so the first entry into ZeroInitializing, ZeroStabilizing or Ready after
        ' Reset fetches the device settings.
        _getSettingsIsPending = True
        _setSettingsIsPending = False
        _pendingSettings = Nothing
        _downloadingFullResolutionWaveIsPending = False
        _pendingFullResolutionWaveDownloadMeasurementId = -1
        _cancelPendingSleepIsPending = False
        _startRecordingIsPending = False
        _stopRecordingIsPending = False
    End Sub

    Public Sub Cancel() Implements IAmAKlondikeSequence.Cancel
    End Sub

    ''' <summary>
    ''' A second call before Execute overwrites the stored dictionary, so only the latest settings
    ''' are applied.
    ''' </summary>
    Public Sub SetSettings(settings As KlondikeDataDictionary) Implements IAmAKlondikeSequence.SetSettings
        _pendingSettings = settings
        _setSettingsIsPending = True
    End Sub

    Public Sub SkipZeroStabilizing() Implements IAmAKlondikeSequence.SkipZeroStabilizing
        _skipZeroStabilizingIsPending = True
    End Sub

    ''' <summary>
    ''' Overwrites any earlier requested id that has not run yet. The Integer id is widened to Long
    ''' when it is passed to the download sequence.
    ''' </summary>
    Public Sub DownloadWave(measurementId As Integer) Implements IAmAKlondikeSequence.DownloadWave
        _pendingFullResolutionWaveDownloadMeasurementId = measurementId
        _downloadingFullResolutionWaveIsPending = True
    End Sub

    ''' <summary>
    ''' Unlike the other requests, this one is not queued as a flag. It is forwarded to the cancel
    ''' collaborator at once and does not wait for the next Execute call.
    ''' </summary>
    Public Sub CancelWaveDownload() Implements IAmAKlondikeSequence.CancelWaveDownload
        _cancelGetCachedFullResolutionWaveSequence.Cancel()
    End Sub

    Public Sub CancelSleepPending() Implements IAmAKlondikeSequence.CancelSleepPending
        _cancelPendingSleepIsPending = True
    End Sub

    Public Sub StartRecording() Implements IAmAKlondikeSequence.StartRecording
        _startRecordingIsPending = True
    End Sub

    Public Sub StopRecording() Implements IAmAKlondikeSequence.StopRecording
        _stopRecordingIsPending = True
    End Sub

    ''' <summary>
    ''' Runs exactly one action per call, in this priority: cancel sleep, skip stabilizing, set
    ''' settings, download, start recording, stop recording, and otherwise poll state. For example,
    ''' with both SetSettings and StartRecording pending, the first call applies the settings, the
    ''' second starts recording, and polling resumes on the third call.
    ''' </summary>
    Public Sub Execute() Implements IAmAKlondikeSequence.Execute
        Try
            If _cancelPendingSleepIsPending Then
                CancelPendingSleep()
            ElseIf _skipZeroStabilizingIsPending Then
                SkipStabilizing()
            ElseIf _setSettingsIsPending Then
                SetSettings()
            ElseIf _downloadingFullResolutionWaveIsPending Then
                DownloadFullResolutionWave()
            ElseIf _startRecordingIsPending Then
                StartManualRecording()
            ElseIf _stopRecordingIsPending Then
                StopManualRecording()
            Else
                GetState()
            End If
        Catch ex As IOException
            HandleExpectedExceptionInExecute(ex)
        Catch ex As WrappedSocketException
            HandleExpectedExceptionInExecute(ex)
        Catch ex As TimeoutException
            HandleExpectedExceptionInExecute(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Swallows the exception after logging it, reports ReconnectingState to listeners and blocks
    ''' for the configured wait, so a caller that loops on Execute retries after a pause instead of
    ''' spinning.
    ''' </summary>
    Private Sub HandleExpectedExceptionInExecute(ex As Exception)
        Log.Log(LogLevel.Error, GetHashCode() & "::Enter""Exception occurred while connected", ex)
        PopulateState(New ReconnectingState())
        _threadSleeper.Sleep(_waitTimeForReconnectAfterException)
    End Sub

    ''' <summary>
    ''' The flag is cleared in Finally, so a failing start is not retried on every later Execute.
    ''' The exception still reaches Execute's handlers. The three sibling handlers below follow the
    ''' same pattern.
    ''' </summary>
    Private Sub StartManualRecording()
        Log.Log(LogLevel.Trace, "Enter")

        Try
            _manualStartRecordingSequence.Execute()
        Finally
            _startRecordingIsPending = False
        End Try
    End Sub

    Private Sub StopManualRecording()
        Log.Log(LogLevel.Trace, "Enter")

        Try
            _manualStopRecordingSequence.Execute()
        Finally
            _stopRecordingIsPending = False
        End Try
    End Sub

    Private Sub SkipStabilizing()
        Log.Log(LogLevel.Trace, "Enter")

        Try
            _skipZeroStabilizingSequence.Execute()
        Finally
            _skipZeroStabilizingIsPending = False
        End Try
    End Sub

    Private Sub CancelPendingSleep()
        Log.Log(LogLevel.Trace, "Enter")

        Try
            _cancelPendingSleepSequence.Execute()
        Finally
            _cancelPendingSleepIsPending = False
        End Try
    End Sub

    ''' <summary>
    ''' Listeners see ApplyingSettingsState before the settings are sent. The pending settings are
    ''' dropped even on failure, so the caller has to call SetSettings again to retry.
    ''' </summary>
    Private Sub SetSettings()
        Log.Log(LogLevel.Trace, "Enter")
        PopulateState(New ApplyingSettingsState())

        Try
            _setSettingsSequence.Execute(_pendingSettings)
        Finally
            _setSettingsIsPending = False
            _pendingSettings = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Raises either FullResolutionWaveAvailable with the converted data or
    ''' FullResolutionWaveMissing with the requested id. Any other exception, IO and timeout
    ''' included, is wrapped in FullResolutionWaveDownloadFailedException, so it bypasses the
    ''' reconnect handling in Execute.
    ''' </summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1804:RemoveUnusedLocals", MessageId:="ex")>
    Private Sub DownloadFullResolutionWave()
        Log.Log(LogLevel.Trace, "Enter")
        PopulateState(New DownloadingWaveState())

        Try
            ' Progress from the download collaborator is forwarded only while this download runs;
            ' the handler is removed in Finally.
            AttachToFullResolutionWaveDownloadSequenceProgressChanged()
            Dim data = _getCachedFullResolutionWaveSequence.Execute(_pendingFullResolutionWaveDownloadMeasurementId)
            Dim waveData As New FullResolutionWaveAvailableEventArgs(KlondikeDataDictionary.Convert(data))
            RaiseEvent FullResolutionWaveAvailable(Me, waveData)
        Catch ex As WaveNotFoundException
            ' The missing-wave event carries the requested id, which is still valid here because
            ' it is reset only in Finally.
            RaiseEvent FullResolutionWaveMissing(Me, New FullResolutionWaveMissingEventArgs(_pendingFullResolutionWaveDownloadMeasurementId))
        Catch ex As Exception
            Throw New FullResolutionWaveDownloadFailedException("Error while downloading full resolution wave", ex)
        Finally
            ' Detaching in Finally matters because AddHandler with the same delegate adds a second
            ' subscription. If the handler were left attached, each later download would forward
            ' every progress event twice.
            DettachFromFullResolutionWaveDownloadSequenceProgressChanged()
            _downloadingFullResolutionWaveIsPending = False
            _pendingFullResolutionWaveDownloadMeasurementId = -1
        End Try
    End Sub

    ''' <summary>
    ''' Battery and trigger-mode data are reported on every poll, independently of the branch chosen
    ''' below. The following checks are exclusive and ordered, so when cached measurements exist the
    ''' digitizer state is not processed on this poll and _lastState stays unchanged.
    ''' </summary>
    Private Sub GetState()
        Dim allTuples = _getStateSequence.Execute()

        If HasBattery(allTuples) Then
            HandleBatteryState(allTuples)
        End If

        If HasTriggerMode(allTuples) Then
            HandleTriggerMode(allTuples)
        End If

        If IsSwitchedOffByUser(allTuples) Then
            HandleSwitchedOffByUser()
        ElseIf HasSleepState(allTuples) Then
            HandleSleepState(allTuples)
        ElseIf AreCachedMeasurementsAvailable(allTuples) Then
            QueryCache()
        ElseIf HasDigitizerState(allTuples) Then
            HandleDigitizerState(allTuples)
        End If
    End Sub

    Private Shared Function HasTriggerMode(tuples As IdTupleDictionary) As Boolean
        Return tuples.ContainsKey(TriggerModeToken)
    End Function

    ''' <summary>
    ''' Copies only the trigger-mode entry into a fresh dictionary, so listeners receive that one
    ''' key instead of the whole poll result.
    ''' </summary>
    Private Sub HandleTriggerMode(tuples As IdTupleDictionary)
        Dim idictTuples As New IdTupleDictionary
        If tuples.ContainsKey(TriggerModeToken) Then
            idictTuples.Add(TriggerModeToken, tuples(TriggerModeToken))
        End If

        If idictTuples.Count > 0 Then
            RaiseEvent TriggerModeDataChanged(Me, New KlondikeDataEventArgs(KlondikeDataDictionary.Convert(idictTuples)))
        End If
    End Sub

    Private Shared Function HasBattery(tuples As IdTupleDictionary) As Boolean
        Return (tuples.ContainsKey(BatteryLevelToken)) OrElse
            (tuples.ContainsKey(BatteryIsChargingToken)) OrElse
            (tuples.ContainsKey(BatteryHasErrorToken)) OrElse
            (tuples.ContainsKey(BatteryChargeToken))
    End Function

    ''' <summary>
    ''' Copies whichever of the four battery keys are present. For example, a poll containing only
    ''' level and charging raises BatteryDataChanged with just those two entries. The event is
    ''' skipped when none of the keys are present.
    ''' </summary>
    Private Sub HandleBatteryState(tuples As IdTupleDictionary)
        Dim idictTuples As New IdTupleDictionary
        If tuples.ContainsKey(BatteryChargeToken) Then
            idictTuples.Add(BatteryChargeToken, tuples(BatteryChargeToken))
        End If

        If tuples.ContainsKey(BatteryLevelToken) Then
            idictTuples.Add(BatteryLevelToken, tuples(BatteryLevelToken))
        End If

        If tuples.ContainsKey(BatteryIsChargingToken) Then
            idictTuples.Add(BatteryIsChargingToken, tuples(BatteryIsChargingToken))
        End If

        If tuples.ContainsKey(BatteryHasErrorToken) Then
            idictTuples.Add(BatteryHasErrorToken, tuples(BatteryHasErrorToken))
        End If

        If idictTuples.Count > 0 Then
            RaiseEvent BatteryDataChanged(Me, New KlondikeDataEventArgs(KlondikeDataDictionary.Convert(idictTuples)))
        End If
    End Sub


    ''' <summary>
    ''' Both conditions are required: the key must exist and its value must convert to True through
    ''' CBool. A key holding False falls through to the sleep and digitizer checks.
    ''' </summary>
    Private Shared Function IsSwitchedOffByUser(tuples As IdTupleDictionary) As Boolean
        Return (tuples.ContainsKey(WasPowerButtonPressedToken)) AndAlso (CBool(tuples(WasPowerButtonPressedToken)))
    End Function

    Private Shared Function HasSleepState(tuples As IdTupleDictionary) As Boolean
        Return tuples.ContainsKey(SleepStateToken)
    End Function

    Private Shared Function HasDigitizerState(tuples As IdTupleDictionary) As Boolean
        Return tuples.ContainsKey(DigitizerStateToken)
    End Function

    ''' <summary>
    ''' Always throws. The exception is not one of the types Execute absorbs, so it reaches the
    ''' caller.
    ''' </summary>
    Private Shared Sub HandleSwitchedOffByUser()
        Throw New KlondikeHostIsSwitchedOffByUserException()
    End Sub

    ''' <summary>
    ''' Unmapped sleep-state strings are only logged. Mapped states other than the three tested
    ''' below are ignored, so the poll ends without raising any state event.
    ''' </summary>
    Private Sub HandleSleepState(tuples As IdTupleDictionary)
        Dim sleepState As String = tuples(SleepStateToken)
        Log.Log(LogLevel.Info, "Sleep State: {0}", sleepState)
        If SysStateMap.Default.ContainsKey(sleepState) Then
            Dim state = SysStateMap.Default(sleepState)

            ' Powering down and imminent sleep end the sequence by exception. Only a pending sleep
            ' is reported as a state, together with its countdown.
            If TypeOf state Is NuggetIsPoweringDownState Then
                Throw New KlondikeHostIsPoweringDownException
            ElseIf TypeOf state Is SleepImminentState Then
                Throw New KlondikeHostIsEnteringSleepModeException
            ElseIf TypeOf state Is SleepPendingState Then
                PopulateState(state)
                PopulateSleepTime(tuples)
            End If
        Else
            Log.Log(LogLevel.Error, "Unsupported Sleep State: {0}", sleepState)
        End If
    End Sub

    ''' <summary>
    ''' The countdown event is raised only when the poll includes the seconds key. The value is
    ''' repacked under the same key in a single-entry dictionary.
    ''' </summary>
    Private Sub PopulateSleepTime(tuples As IdTupleDictionary)
        If tuples.ContainsKey(SecondsUntilSleepingToken) Then
            Dim secondsUntilSleeping As Integer = tuples(SecondsUntilSleepingToken)
            Log.Log(LogLevel.Info, "Seconds until sleeping: {0}", secondsUntilSleeping)
            Dim sleepTimeDict As New IdTupleDictionary
            sleepTimeDict.Add(SecondsUntilSleepingToken, secondsUntilSleeping)
            RaiseEvent PendingSleepTimeDataChanged(Me, New KlondikeDataEventArgs(KlondikeDataDictionary.Convert(sleepTimeDict)))
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the count key is missing. For example, a count of 0 gives False and a
    ''' count of 3 gives True.
    ''' </summary>
    Private Shared Function AreCachedMeasurementsAvailable(tuples As IdTupleDictionary) As Boolean
        Dim cachedMeasurementsAvailable = False

        If tuples.ContainsKey(CountOfCachedMeasurementsToken) Then
            cachedMeasurementsAvailable = (CInt(tuples(CountOfCachedMeasurementsToken)) > 0)
        End If

        Return cachedMeasurementsAvailable
    End Function

    ''' <summary>
    ''' Raises RetrievingResultsState, runs the cache collaborator once and raises
    ''' FinishedMeasurement with its result. If the device still reports cached measurements on the
    ''' next poll, this runs again.
    ''' </summary>
    Private Sub QueryCache()
        Log.Log(LogLevel.Trace, "Enter")
        RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(New RetrievingResultsState()))
        Dim measResults = _getCachedMeasurementSequence.Execute()
        RaiseEvent FinishedMeasurement(Me, New KlondikeDataEventArgs(KlondikeDataDictionary.Convert(measResults)))
    End Sub

    ''' <summary>
    ''' Checks the mapped state in this order: error and the two offline-after-limit states end by
    ''' exception, plain Offline restarts the device, and every other state is reported. Only the
    ''' reported states and Offline reach the assignment of _lastState, because the throwing
    ''' branches leave first.
    ''' </summary>
    Private Sub HandleDigitizerState(tuples As IdTupleDictionary)
        Dim digitizerState As String = tuples(DigitizerStateToken)

        Log.Log(LogLevel.Trace, "Enter::{0}", digitizerState)

        If DigitizerStateMap.Default.ContainsKey(digitizerState) Then
            Dim newState = DigitizerStateMap.Default(digitizerState)

            If TypeOf newState Is DigitizerErrorState Then
                ThrowDigitizerErrorException(tuples)
            ElseIf TypeOf newState Is OfflineAfterRawReplayFinishedState Then
                Throw New OfflineAfterRawReplayFinishedException()
            ElseIf TypeOf newState Is OfflineAfterProfileMeasurementCountReachedState Then
                Throw New OfflineAfterProfileMeasurementCountReachedException()
            ElseIf TypeOf newState Is OfflineState Then
                ' Plain Offline triggers the start collaborator without raising StateChanged. The
                ' state is still stored as _lastState.
                _startSequence.Execute()
            Else

                PopulateState(newState)

                ' Every transition check below reads _lastState, which is updated only after them.
                ' Moving that assignment earlier would make every check see no transition.
                If StateChangedToInit(newState) Then
                    _getSettingsIsPending = True
                End If

                ' Real-time values are processed only while in MeasuringState and only when the
                ' poll includes the nested results key.
                If CanPopulateRealTimeResults(newState, tuples) Then
                    HandleRealTimeResults(tuples)
                End If

                ' Example trace: ReadingCalibration sets the pending flag, and the next
                ' ZeroInitializing fetches settings and clears the flag. A repeated
                ' ZeroInitializing is not a transition, and a later Ready finds the flag already
                ' cleared, so settings are fetched once per calibration.
                If CanUpdateSettings(newState) Then
                    GetSettings()
                End If
            End If

            _lastState = newState
        Else
            Log.Log(LogLevel.Error, "Unsupported State: {0}", digitizerState)
        End If
    End Sub

    Private Sub PopulateState(currentState As KlondikeStateBase)
        RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(currentState))
    End Sub

    ''' <summary>
    ''' Both conditions must hold. Results present outside MeasuringState are ignored, and
    ''' MeasuringState without results does nothing.
    ''' </summary>
    Private Shared Function CanPopulateRealTimeResults(currentState As KlondikeStateBase, tuples As IdTupleDictionary) As Boolean
        Return (TypeOf currentState Is MeasuringState) AndAlso (HasRealTimeResults(tuples))
    End Function

    ''' <summary>
    ''' Requires both a fresh entry into ZeroInitializing, ZeroStabilizing or Ready and a pending
    ''' fetch, which Reset or a fresh ReadingCalibration sets.
    ''' </summary>
    Private Function CanUpdateSettings(currentState As KlondikeStateBase) As Boolean
        Return (StateChangedToZeroInit(currentState) OrElse
                StateChangedToZeroStabilizing(currentState) OrElse
                StateChangedToReady(currentState)) AndAlso
               _getSettingsIsPending
    End Function

    ''' <summary>
    ''' True only on the first poll that reports ReadingCalibration after a different state or after
    ''' Reset. The next three functions apply the same rule to their own state types.
    ''' </summary>
    Private Function StateChangedToInit(currentState As KlondikeStateBase) As Boolean
        Return (TypeOf currentState Is ReadingCalibrationState) AndAlso (TypeOf _lastState Is ReadingCalibrationState) = False
    End Function

    Private Function StateChangedToZeroInit(currentState As KlondikeStateBase) As Boolean
        Return (TypeOf currentState Is ZeroInitializingState) AndAlso (TypeOf _lastState Is ZeroInitializingState) = False
    End Function

    Private Function StateChangedToZeroStabilizing(currentState As KlondikeStateBase) As Boolean
        Return (TypeOf currentState Is ZeroStabilizingState) AndAlso (TypeOf _lastState Is ZeroStabilizingState) = False
    End Function

    Private Function StateChangedToReady(currentState As KlondikeStateBase) As Boolean
        Return (TypeOf currentState Is ReadyState) AndAlso (TypeOf _lastState Is ReadyState) = False
    End Function

    ''' <summary>
    ''' Always throws DigitizerErrorException. It carries the generic error state unless the error
    ''' id maps to a specific state in DigitizerStateMap; unmapped ids are only logged and the
    ''' generic state is kept.
    ''' </summary>
    Private Shared Sub ThrowDigitizerErrorException(tuples As IdTupleDictionary)
        Log.Log(LogLevel.Trace, "Enter")

        Dim state As KlondikeStateBase = New DigitizerErrorState
        If tuples.ContainsKey(DigitizerErrorIdToken) Then
            Dim errId As String = tuples(DigitizerErrorIdToken)
            If DigitizerStateMap.Default.ContainsKey(errId) Then
                state = DigitizerStateMap.Default(errId)
            Else
                Log.Log(LogLevel.Error, "Unsupported State: {0}", errId)
            End If
        End If
        Throw New DigitizerErrorException(state)
    End Sub

    ''' <summary>
    ''' The flag is cleared before the collaborator runs, so if the fetch throws it is not retried
    ''' until the next calibration transition or Reset.
    ''' </summary>
    Private Sub GetSettings()
        Log.Log(LogLevel.Trace, "Enter")
        _getSettingsIsPending = False
        Dim newSettings = _getSettingsSequence.Execute()
        ' The collaborator already returns the event arguments, so they are passed to listeners
        ' unchanged.
        RaiseEvent SettingsChanged(Me, newSettings)
    End Sub

    Private Shared Function HasRealTimeResults(tuples As IdTupleDictionary) As Boolean
        Return tuples.ContainsKey(RealTimeResultsToken)
    End Function

    ''' <summary>
    ''' The nested results dictionary is cast and converted. The DgId of the new results decides
    ''' between a new exposure and an update of the current one.
    ''' </summary>
    Private Sub HandleRealTimeResults(tuples As IdTupleDictionary)
        Log.Log(LogLevel.Trace, "Enter")
        Dim currentResult As KlondikeDataDictionary = KlondikeDataDictionary.Convert(CType(tuples(RealTimeResultsToken), IdTupleDictionary))

        ' Example: the previous results have DgId 7. New results with DgId 7 update the current
        ' exposure, while DgId 8, or no DgId at all, start a new one.
        If _lastRealTimeResults Is Nothing Then
            StartNewExposure(currentResult)
        ElseIf (HaveSameIds(_lastRealTimeResults, currentResult)) Then
            UpdateRealTimeValues(currentResult)
        Else
            DiscardOldExposureAndStartNewExposure(currentResult)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when both dictionaries carry the same DgId.
    ''' </summary>
    Private Shared Function HaveSameIds(first As KlondikeDataDictionary, second As KlondikeDataDictionary) As Boolean
        ' Different defaults, -1 and -2, make two dictionaries without DgId compare unequal, so
        ' missing ids are treated as a new exposure.
        Dim firstId As Long = -1
        If first.ContainsKey("DgId") Then
            firstId = first("DgId")
        End If

        Dim secondId As Long = -2
        If second.ContainsKey("DgId") Then
            secondId = second("DgId")
        End If

        Return firstId = secondId
    End Function

    Private Sub StartNewExposure(results As KlondikeDataDictionary)
        Log.Log(LogLevel.Trace, "Enter")
        _lastRealTimeResults = results
        RaiseEvent NewExposureStarted(Me, New KlondikeDataEventArgs(_lastRealTimeResults))
    End Sub

    Private Sub UpdateRealTimeValues(results As KlondikeDataDictionary)
        Log.Log(LogLevel.Trace, "Enter")
        _lastRealTimeResults = results
        RaiseEvent RealTimeValuesUpdated(Me, New KlondikeDataEventArgs(_lastRealTimeResults))
    End Sub

    ''' <summary>
    ''' Behaves the same as StartNewExposure. The previous exposure is simply replaced, and no event
    ''' signals that it was discarded.
    ''' </summary>
    Private Sub DiscardOldExposureAndStartNewExposure(results As KlondikeDataDictionary)
        Log.Log(LogLevel.Trace, "Enter")
        _lastRealTimeResults = results
        RaiseEvent NewExposureStarted(Me, New KlondikeDataEventArgs(_lastRealTimeResults))
    End Sub

    Private Sub AttachToFullResolutionWaveDownloadSequenceProgressChanged()
        AddHandler _cachedFullResolutionWaveDownloadProgressChangedSequence.ProgressChanged, AddressOf OnFullResolutionWaveDownloadProgressChanged
    End Sub

    Private Sub DettachFromFullResolutionWaveDownloadSequenceProgressChanged()
        RemoveHandler _cachedFullResolutionWaveDownloadProgressChangedSequence.ProgressChanged, AddressOf OnFullResolutionWaveDownloadProgressChanged
    End Sub

    Private Sub OnFullResolutionWaveDownloadProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        ' The original sender, the progress collaborator, is passed on instead of Me. Only the
        ' progress value is copied into the new event arguments.
        RaiseEvent FullResolutionWaveDownloadProgressChanged(sender, New FullResolutionWaveDownloadProgressChangedEventArgs(e.Progress))
    End Sub
End Class
End Namespace
