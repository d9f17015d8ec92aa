' Turns callers' requests and periodic state polls into calls on injected device sequences, and
' reports the outcomes as events. Public request methods only set pending flags, store parameters
' or enqueue settings. Each call to Execute then performs at most one pending action, in a fixed
' priority order, or polls the state when nothing is pending. A poll returns a keyed dictionary
' that is split into battery, trigger-mode and countdown events, then handled as power-off, sleep,
' cached-result retrieval or a digitizer state. Digitizer handling decides when to refresh
' settings and tracks real-time results per exposure by DgId. Connection failures become a
' ReconnectingState followed by a configured pause, specific action failures become error states,
' and Reset drops all pending work and rearms the settings refresh.
Imports System.IO
Imports System.Net.Sockets
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonClient.Contracts.Exceptions
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports System.Collections.Concurrent
Imports Obdedex.LogWrapper

Namespace Sequences

    Partial Public Class YukonSequence
        Implements IAmAYukonSequence
        Private Shared ReadOnly Log As Obdedex.LogWrapper.Logger = New Obdedex.LogWrapper.Logger(GetType(YukonSequence).FullName)
        ''' <summary>
        ''' Keys looked up in the dictionary returned by the state poll. The Sys-prefixed ones feed
        ''' battery, sleep, power-button and countdown handling, and the others feed digitizer,
        ''' cache, trigger-mode and real-time handling.
        ''' </summary>
        Private Const DigitizerStateToken As String = "DigitizerState"
        Private Const DigitizerErrorIdToken As String = "DigitizerErrorId"
        Private Const CountOfCachedMeasurementsToken As String = "CountOfCachedMeasurements"
        Private Const RealTimeResultsToken As String = "RealTimeResults"
        Private Const SleepStateToken As String = "SysSleepState"
        Private Const BatteryChargeToken As String = "SysBatteryCharge"
        Private Const BatteryLevelToken As String = "SysBatteryLevel"
        Private Const BatteryIsChargingToken As String = "SysBatteryIsCharging"
        Private Const BatteryHasErrorToken As String = "SysBatteryHasError"
        Private Const WasPowerButtonPressedToken As String = "SysWasPowerButtonPressed"
        Private Const SecondsUntilSleepingToken As String = "SysSecondsUntilSleeping"
        Private Const TriggerModeToken As String = "DgTriggerMode"
        Private Const RemainingZeroStabilizingDurationToken As String = "DgRemainingZeroStabilizingDuration"

        ''' <summary>
        ''' RaiseEvent is synchronous, so these events are raised inside Execute, except download
        ''' progress, which is forwarded from whichever thread raises ProgressChanged. A handler
        ''' that throws therefore unwinds through the same catch clauses in Execute as a device
        ''' failure.
        ''' </summary>
        Public Event StateChanged As EventHandler(Of YukonStateChangedEventArgs) Implements IHaveYukonState.StateChanged
        Public Event NewExposureStarted As EventHandler(Of YukonDataEventArgs) Implements IHaveYukonState.NewExposureStarted
        Public Event RealTimeValuesUpdated As EventHandler(Of YukonDataEventArgs) Implements IHaveYukonState.RealTimeValuesUpdated
        Public Event FinishedMeasurement As EventHandler(Of YukonDataEventArgs) Implements IHaveYukonState.FinishedMeasurement
        Public Event SettingsChanged As EventHandler(Of YukonSettingsChangedEventArgs) Implements IHaveYukonState.SettingsChanged
        Public Event FullResolutionWaveAvailable As EventHandler(Of FullResolutionWaveAvailableEventArgs) Implements IHaveYukonState.FullResolutionWaveAvailable
        Public Event FullResolutionWaveMissing As EventHandler(Of FullResolutionWaveMissingEventArgs) Implements IHaveYukonState.FullResolutionWaveMissing
        Public Event FullResolutionWaveDownloadProgressChanged As EventHandler(Of FullResolutionWaveDownloadProgressChangedEventArgs) Implements IHaveYukonState.FullResolutionWaveDownloadProgressChanged
        Public Event BatteryDataChanged As EventHandler(Of YukonDataEventArgs) Implements IHaveYukonState.BatteryDataChanged
        Public Event PendingSleepTimeDataChanged As EventHandler(Of YukonDataEventArgs) Implements IHaveYukonState.PendingSleepTimeDataChanged
        Public Event TriggerModeDataChanged As EventHandler(Of YukonDataEventArgs) Implements IHaveYukonState.TriggerModeDataChanged
        Public Event ZeroStabilizingCountdownDurationDataChanged As EventHandler(Of YukonDataEventArgs) Implements IHaveYukonState.ZeroStabilizingCountdownDurationDataChanged
        Public Event ReanalizingRawDataFinished As EventHandler(Of YukonDataEventArgs) Implements IHaveYukonState.ReanalizingRawDataFinished
        Public Event FileTransferInitialized As EventHandler(Of YukonDataEventArgs) Implements IHaveYukonState.FileTransferInitialized
        Public Event FileTransferred As EventHandler(Of YukonDataEventArgs) Implements IHaveYukonState.FileTransferred
        Public Event FileTransferFinalized As EventHandler(Of YukonDataEventArgs) Implements IHaveYukonState.FileTransferFinalized
        Public Event FileTransferAborted As EventHandler(Of YukonDataEventArgs) Implements IHaveYukonState.FileTransferAborted

        ''' <summary>
        ''' Passed unchanged to the sleeper after each connection exception; its unit is whatever
        ''' ICanSleep.Sleep expects.
        ''' </summary>
        Private ReadOnly _waitTimeForReconnectAfterException As Integer
        Private ReadOnly _threadSleeper As ICanSleep
        Private ReadOnly _getStateSequence As ICanBeExecutedWithResult(Of IdTupleDictionary)
        Private ReadOnly _getSettingsSequence As ICanBeExecutedWithResult(Of YukonSettingsChangedEventArgs)
        Private ReadOnly _setSettingsSequence As ICanBeExecutedWithParameter(Of YukonDataDictionary)
        Private ReadOnly _getCachedMeasurementSequence As ICanBeExecutedWithResult(Of IdTupleDictionary)
        Private ReadOnly _getCachedFullResolutionWaveSequence As ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary)
        Private ReadOnly _cachedFullResolutionWaveDownloadProgressChangedSequence As IReportProgress
        Private ReadOnly _cancelGetCachedFullResolutionWaveSequence As Contracts.ICanBeCanceled
        Private ReadOnly _skipZeroStabilizingSequence As ICanBeExecuted
        Private ReadOnly _cancelPendingSleepSequence As ICanBeExecuted
        Private ReadOnly _startManualRecordingSequence As ICanBeExecuted
        Private ReadOnly _stopManualRecordingSequence As ICanBeExecuted
        Private ReadOnly _startRecordingSequence As ICanBeExecuted
        Private ReadOnly _stopRecordingSequence As ICanBeExecuted
        Private ReadOnly _reanalizeRawDataSequence As ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary)
        Private ReadOnly _updateMeasurementProfileLibrarySequence As ICanBeExecuted
        Private ReadOnly _fileTransferInitializeSequence As ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary)
        Private ReadOnly _fileTransferSequence As ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary)
        Private ReadOnly _fileTransferFinalizeSequence As ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary)
        Private ReadOnly _fileTransferAbortSequence As ICanBeExecutedWithResult(Of YukonDataDictionary)
        ''' <summary>
        ''' Holds the most recent real-time result set so the next one can be classified as an
        ''' update or a new exposure. Nothing means the next result always starts a new exposure.
        ''' </summary>
        Private _lastRealTimeResults As YukonDataDictionary
        ''' <summary>
        ''' The last mapped digitizer state handled without a digitizer error. It is assigned only
        ''' at the end of HandleDigitizerState, so a state that throws a DigitizerErrorException
        ''' does not replace it.
        ''' </summary>
        Private _lastState As YukonStateBase
        ''' <summary>
        ''' _getSettingsIsPending arms an automatic refresh that still needs a qualifying state in
        ''' CanUpdateSettings. _getSettingsExternalRequestIsPending marks a caller request that is
        ''' honoured on the next mapped digitizer state, with no state condition.
        ''' </summary>
        Private _skipZeroStabilizingIsPending As Boolean
        Private _getSettingsIsPending As Boolean
        Private _getSettingsExternalRequestIsPending As Boolean
        ''' <summary>
        ''' Settings are queued rather than flagged, so several SetSettings calls made between two
        ''' Execute calls are all applied, in call order. SetSettingsIsPending simply reports
        ''' whether this queue holds anything.
        ''' </summary>
        Private _pendingSettings As ConcurrentQueue(Of YukonDataDictionary)
        Private ReadOnly Property SetSettingsIsPending As Boolean
            Get
                Return Not _pendingSettings.IsEmpty
            End Get
        End Property
        ''' <summary>
        ''' The id is -1 whenever no download is pending.
        ''' </summary>
        Private _downloadingFullResolutionWaveIsPending As Boolean
        Private _pendingFullResolutionWaveDownloadMeasurementId As Integer
        Private _cancelPendingSleepIsPending As Boolean
        Private _startManualRecordingIsPending As Boolean
        Private _stopManualRecordingIsPending As Boolean
        Private _startRecordingIsPending As Boolean
        Private _stopRecordingIsPending As Boolean
        Private _reanalizeRawDataIsPending As Boolean
        Private _updateMeasurementProfileLibraryIsPending As Boolean
        ''' <summary>
        ''' Kept until the reanalysis runs and cleared afterwards; a second ReanalizeRawData call
        ''' before then replaces it.
        ''' </summary>
        Private _pendingReanalizeRawDataSettings As YukonDataDictionary
        Private _fileTransferInitializeIsPending As Boolean
        Private _fileTransferIsPending As Boolean
        Private _fileTransferFinalizeIsPending As Boolean
        ''' <summary>
        ''' Shared by the initialize, transfer and finalize requests. Each of those calls overwrites
        ''' it, so steps requested before Execute runs them all use the parameters from the latest
        ''' call. Only Reset clears it.
        ''' </summary>
        Private _fileTransferParameters As YukonDataDictionary
        Private _fileTransferAbortIsPending As Boolean

        ''' <summary>
        ''' Stores every collaborator and then calls Reset, so a new instance starts with no pending
        ''' actions and with the automatic settings refresh armed.
        ''' </summary>
        Public Sub New(ByVal getStateSequence As ICanBeExecutedWithResult(Of IdTupleDictionary),
                       getCachedMeasurementSequence As ICanBeExecutedWithResult(Of IdTupleDictionary),
                       ByVal getSettingsSequence As ICanBeExecutedWithResult(Of YukonSettingsChangedEventArgs),
                       ByVal setSettingsSequence As ICanBeExecutedWithParameter(Of YukonDataDictionary),
                       skipZeroStabilizingSequence As ICanBeExecuted,
                       cancelPendingSleepSequence As ICanBeExecuted,
                       ByVal getCachedFullResolutionWaveSequence As ICanBeExecutedWithParameterAndResult(Of Long, IdTupleDictionary),
                       ByVal cancelGetCachedFullResolutionWaveSequence As Contracts.ICanBeCanceled,
                       ByVal cachedFullResolutionWaveDownloadProgressChangedSequence As IReportProgress,
                       startManualRecordingSequence As ICanBeExecuted,
                       stopManualRecordingSequence As ICanBeExecuted,
                       startRecordingSequence As ICanBeExecuted,
                       stopRecordingSequence As ICanBeExecuted,
                       reanalizeRawDataSequence As ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary),
                       updateMeasurementProfileLibrarySequence As ICanBeExecuted,
                       fileTransferInitializeSequence As ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary),
                       fileTransferSequence As ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary),
                       fileTransferFinalizeSequence As ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary),
                       fileTranferAbortSequence As ICanBeExecutedWithResult(Of YukonDataDictionary),
                       ByVal waitTimeForReconnectAfterException As Integer,
                       ByVal threadSleeper As ICanSleep)

            _getStateSequence = getStateSequence
            _getCachedMeasurementSequence = getCachedMeasurementSequence
            _getSettingsSequence = getSettingsSequence
            _setSettingsSequence = setSettingsSequence
            _skipZeroStabilizingSequence = skipZeroStabilizingSequence
            _getCachedFullResolutionWaveSequence = getCachedFullResolutionWaveSequence
            _cancelGetCachedFullResolutionWaveSequence = cancelGetCachedFullResolutionWaveSequence
            _cachedFullResolutionWaveDownloadProgressChangedSequence = cachedFullResolutionWaveDownloadProgressChangedSequence

            _waitTimeForReconnectAfterException = waitTimeForReconnectAfterException
            _cancelPendingSleepSequence = cancelPendingSleepSequence
            _startManualRecordingSequence = startManualRecordingSequence
            _stopManualRecordingSequence = stopManualRecordingSequence
            _startRecordingSequence = startRecordingSequence
            _stopRecordingSequence = stopRecordingSequence
            _reanalizeRawDataSequence = reanalizeRawDataSequence
            _updateMeasurementProfileLibrarySequence = updateMeasurementProfileLibrarySequence
            _fileTransferInitializeSequence = fileTransferInitializeSequence
            _fileTransferSequence = fileTransferSequence
            _fileTransferFinalizeSequence = fileTransferFinalizeSequence
            _fileTransferAbortSequence = fileTranferAbortSequence
            _threadSleeper = threadSleeper
            ' The queue is created before Reset runs, because Reset drains it through
            ' ClearPendingSettings.
            _pendingSettings = New ConcurrentQueue(Of YukonDataDictionary)
            Reset()
        End Sub

        ''' <summary>
        ''' Forgets the last exposure and the last state, drops every pending flag, parameter and
        ''' queued setting, and rearms the automatic settings refresh. An action already executing
        ''' is not interrupted by this method.
        ''' </summary>
        Public Sub Reset() Implements IAmAYukonSequence.Reset
            Log.Log(LogLevel.Trace, "Enter")
            _lastRealTimeResults = Nothing
            _lastState = Nothing
            _skipZeroStabilizingIsPending = False
            'NOTE: When a connection is re-established, after a lost connection, the settings should be refrehsed by default, which is why we set this here to true
            _getSettingsIsPending = True
            _getSettingsExternalRequestIsPending = False
            ClearPendingSettings()
            _downloadingFullResolutionWaveIsPending = False
            ' The value -1 matches what ExecuteDownloadFullResolutionWave leaves behind after a
            ' download.
            _pendingFullResolutionWaveDownloadMeasurementId = -1
            _cancelPendingSleepIsPending = False
            _startManualRecordingIsPending = False
            _stopManualRecordingIsPending = False
            _startRecordingIsPending = False
            _stopRecordingIsPending = False
            _reanalizeRawDataIsPending = False
            _pendingReanalizeRawDataSettings = Nothing
            _updateMeasurementProfileLibraryIsPending = False
            _fileTransferInitializeIsPending = False
            _fileTransferIsPending = False
            _fileTransferFinalizeIsPending = False
            _fileTransferParameters = Nothing
            _fileTransferAbortIsPending = False
        End Sub

        ''' <summary>
        ''' Dequeues and discards items until the queue reports empty. A failed TryDequeue is only
        ''' logged, and the loop tries again while items remain.
        ''' </summary>
        Private Sub ClearPendingSettings()
            Do While Not _pendingSettings.IsEmpty
                Dim setting As YukonDataDictionary = Nothing
                If Not _pendingSettings.TryDequeue(setting) Then
                    Log.Warn("Failure while clearing pending settings!")
                End If
            Loop
        End Sub

        Public Sub Cancel() Implements IAmAYukonSequence.Cancel
        End Sub

        ''' <summary>
        ''' Only enqueues. The settings reach the device on a later Execute call, after any pending
        ''' cancel-sleep or skip-zero-stabilizing request, because Execute checks those first.
        ''' </summary>
        Public Sub SetSettings(ByVal settings As YukonDataDictionary) Implements IHaveYukonState.SetSettings
            Log.Log(LogLevel.Trace, "Enter")
            _pendingSettings.Enqueue(settings)
        End Sub

        ''' <summary>
        ''' Only flags the request. ExecuteGetSettings runs the next time HandleDigitizerState sees
        ''' a state found in DigitizerStateMap, because this flag alone satisfies CanUpdateSettings.
        ''' </summary>
        Public Sub GetSettings() Implements IHaveYukonState.GetSettings
            _getSettingsExternalRequestIsPending = True
        End Sub

        Public Sub SkipZeroStabilizing() Implements IHaveYukonState.SkipZeroStabilizing
            _skipZeroStabilizingIsPending = True
        End Sub

        ''' <summary>
        ''' The id is stored before the flag is set. A second call before Execute runs replaces the
        ''' id, so only the latest requested wave is downloaded.
        ''' </summary>
        Public Sub DownloadWave(ByVal measurementId As Integer) Implements IHaveYukonState.DownloadWave
            _pendingFullResolutionWaveDownloadMeasurementId = measurementId
            _downloadingFullResolutionWaveIsPending = True
        End Sub

        ''' <summary>
        ''' Unlike the other requests, this acts at once on the cancel collaborator instead of
        ''' setting a flag. That lets it reach a download already running inside Execute on another
        ''' thread.
        ''' </summary>
        Public Sub CancelWaveDownload() Implements IHaveYukonState.CancelWaveDownload
            _cancelGetCachedFullResolutionWaveSequence.Cancel()
        End Sub

        Public Sub CancelPendingSleep() Implements IHaveYukonState.CancelPendingSleep
            _cancelPendingSleepIsPending = True
        End Sub

        Public Sub StartManualRecording() Implements IHaveYukonState.StartManualRecording
            _startManualRecordingIsPending = True
        End Sub

        Public Sub StopManualRecording() Implements IHaveYukonState.StopManualRecording
            _stopManualRecordingIsPending = True
        End Sub

        Public Sub StartRecording() Implements IHaveYukonState.StartRecording
            _startRecordingIsPending = True
        End Sub

        Public Sub StopRecording() Implements IHaveYukonState.StopRecording
            _stopRecordingIsPending = True
        End Sub

        ''' <summary>
        ''' The settings are held until Execute runs the reanalysis; the flag set next is what makes
        ''' Execute pick it up.
        ''' </summary>
        Public Sub ReanalizeRawData(ByVal settings As YukonDataDictionary) Implements IHaveYukonState.ReanalizeRawData
            _pendingReanalizeRawDataSettings = settings
            _reanalizeRawDataIsPending = True
        End Sub

        Public Sub UpdateMeasurementProfileLibrary() Implements IHaveYukonState.UpdateMeasurementProfileLibrary
            _updateMeasurementProfileLibraryIsPending = True
        End Sub

        Public Sub InitializeFileTransfer(parameters As YukonDataDictionary) Implements IHaveYukonState.InitializeFileTransfer
            _fileTransferParameters = parameters
            _fileTransferInitializeIsPending = True
        End Sub

        ''' <summary>
        ''' If InitializeFileTransfer and TransferFile are both called before Execute runs, one
        ''' Execute call initializes and the next one transfers. Both steps use the parameters
        ''' passed to TransferFile, because the field was overwritten.
        ''' </summary>
        Public Sub TransferFile(parameters As YukonDataDictionary) Implements IHaveYukonState.TransferFile
            _fileTransferParameters = parameters
            _fileTransferIsPending = True
        End Sub

        Public Sub FinalizeFileTransfer(parameters As YukonDataDictionary) Implements IHaveYukonState.FinalizeFileTransfer
            _fileTransferParameters = parameters
            _fileTransferFinalizeIsPending = True
        End Sub

        Public Sub AbortFileTransfer() Implements IHaveYukonState.AbortFileTransfer
            _fileTransferAbortIsPending = True
        End Sub

        ''' <summary>
        ''' Performs one unit of work per call: the first pending request in the order below, or a
        ''' state poll when nothing is pending. For example, with start-recording and file-transfer
        ''' both pending, the first call starts recording and the second runs the transfer. State is
        ''' polled only on a call where no flag is set and the settings queue is empty.
        ''' </summary>
        Public Sub Execute() Implements IAmAYukonSequence.Execute
            Try
                If _cancelPendingSleepIsPending Then
                    ExecuteCancelPendingSleep()
                ElseIf _skipZeroStabilizingIsPending Then
                    ExecuteSkipZeroStabilizing()
                ElseIf SetSettingsIsPending Then
                    ExecuteSetSettings()
                ElseIf _downloadingFullResolutionWaveIsPending Then
                    ExecuteDownloadFullResolutionWave()
                ElseIf _startManualRecordingIsPending Then
                    ExecuteStartManualRecording()
                ElseIf _stopManualRecordingIsPending Then
                    ExecuteStopManualRecording()
                ElseIf _startRecordingIsPending Then
                    ExecuteStartRecording()
                ElseIf _stopRecordingIsPending Then
                    ExecuteStopRecording()
                ElseIf _reanalizeRawDataIsPending Then
                    ExecuteReanalizeRawData()
                ElseIf _updateMeasurementProfileLibraryIsPending Then
                    ExecuteUpdateMeasurementProfileLibrary()
                ElseIf _fileTransferInitializeIsPending Then
                    ExecuteFileTransferInitialize()
                ElseIf _fileTransferIsPending Then
                    ExecuteFileTransfer()
                ElseIf _fileTransferFinalizeIsPending Then
                    ExecuteFileTransferFinalize()
                ElseIf _fileTransferAbortIsPending Then
                    ExecuteFileTransferAbort()
                Else
                    ExecuteGetState()
                End If
            Catch e As IOException
                HandleExpectedConnectionExceptionInExecute(e)
            Catch e As WrappedSocketException
                HandleExpectedConnectionExceptionInExecute(e)
            Catch e As TimeoutException
                HandleExpectedConnectionExceptionInExecute(e)
            Catch e As DigitizerErrorException
                Log.Log(LogLevel.Warning, "Exception occurred while connected:", e)
                PopulateState(e.State)
            Catch e As ApplyingSettingsFailedException
                Log.Log(LogLevel.Warning, "Exception occurred while connected:", e)
                PopulateState(New ApplyingSettingsFailedErrorState)
            Catch e As FullResolutionWaveDownloadFailedException
                Log.Log(LogLevel.Warning, "Exception occurred while connected:", e)
                PopulateState(New DownloadingWaveFailedErrorState)
            Catch e As FileTransferException
                Log.Log(LogLevel.Warning, "Exception occured while connected:", e)
                PopulateState(New FileTransferFailedErrorState)
            End Try
        End Sub

        ''' <summary>
        ''' Publishes ReconnectingState, then blocks the calling thread for the configured wait
        ''' before returning. This delays the caller's next Execute call after a lost connection.
        ''' </summary>
        Private Sub HandleExpectedConnectionExceptionInExecute(ex As Exception)
            Log.Log(LogLevel.Warning, GetHashCode() & "::Enter""Exception occurred while connected", ex)
            PopulateState(New ReconnectingState)
            _threadSleeper.Sleep(_waitTimeForReconnectAfterException)
        End Sub

        ''' <summary>
        ''' Each simple command helper runs its sequence and clears its flag in Finally. A request
        ''' is therefore attempted exactly once, whether it succeeds or throws.
        ''' </summary>
        Private Sub ExecuteStartManualRecording()
            Log.Log(LogLevel.Trace, "Enter")
            Try
                _startManualRecordingSequence.Execute()
            Finally
                _startManualRecordingIsPending = False
            End Try
        End Sub

        Private Sub ExecuteStopManualRecording()
            Log.Log(LogLevel.Trace, "Enter")
            Try
                _stopManualRecordingSequence.Execute()
            Finally
                _stopManualRecordingIsPending = False
            End Try
        End Sub

        Private Sub ExecuteStartRecording()
            Log.Log(LogLevel.Trace, "Enter")
            Try
                _startRecordingSequence.Execute()
            Finally
                _startRecordingIsPending = False
            End Try
        End Sub

        ''' <summary>
        ''' StoppingState is published before the device call, so listeners see it even when the
        ''' stop fails.
        ''' </summary>
        Private Sub ExecuteStopRecording()
            Log.Log(LogLevel.Trace, "Enter")
            PopulateState(New StoppingState)
            Try
                _stopRecordingSequence.Execute()
            Finally
                _stopRecordingIsPending = False
            End Try
        End Sub

        Private Sub ExecuteSkipZeroStabilizing()
            Log.Log(LogLevel.Trace, "Enter")
            Try
                _skipZeroStabilizingSequence.Execute()
            Finally
                _skipZeroStabilizingIsPending = False
            End Try
        End Sub

        Private Sub ExecuteCancelPendingSleep()
            Log.Log(LogLevel.Trace, "Enter")
            Try
                _cancelPendingSleepSequence.Execute()
            Finally
                _cancelPendingSleepIsPending = False
            End Try
        End Sub

        ''' <summary>
        ''' Publishes ApplyingSettingsState once, then applies every queued setting, in order,
        ''' within this single Execute call. Settings enqueued from another thread while the loop
        ''' runs are applied too. If one application throws, it has already been dequeued and is
        ''' dropped, while the rest stay queued for the next Execute.
        ''' </summary>
        Private Sub ExecuteSetSettings()
            Log.Log(LogLevel.Trace, "Enter")
            PopulateState(New ApplyingSettingsState)
            Do While Not _pendingSettings.IsEmpty
                ExecuteNextSetSettings()
            Loop
        End Sub

        ''' <summary>
        ''' By ConcurrentQueue semantics, TryDequeue fails only if the queue emptied after the
        ''' IsEmpty check, for example through a concurrent Reset. Nothing is applied then, and the
        ''' loop checks the queue again.
        ''' </summary>
        Private Sub ExecuteNextSetSettings()
            Dim settings As YukonDataDictionary = Nothing
            If _pendingSettings.TryDequeue(settings) Then
                _setSettingsSequence.Execute(settings)
            Else
                Log.Warn("Failed to dequeue next settings!")
            End If
        End Sub

        ''' <summary>
        ''' Progress is forwarded only for the length of this download: the handler is attached
        ''' before the sequence starts and removed in Finally, so repeated downloads never stack
        ''' handlers. A WaveNotFoundException becomes FullResolutionWaveMissing and Execute returns
        ''' normally. Any other failure, including one thrown by a FullResolutionWaveAvailable
        ''' handler, is wrapped in FullResolutionWaveDownloadFailedException, which Execute maps to
        ''' DownloadingWaveFailedErrorState.
        ''' </summary>
        Private Sub ExecuteDownloadFullResolutionWave()
            Log.Log(LogLevel.Trace, "Enter")
            PopulateState(New DownloadingWaveState)
            Try
                AttachToFullResolutionWaveDownloadSequenceProgressChanged()
                ' The Integer id widens implicitly to the Long parameter the sequence takes.
                Dim fullResolutionWave As IdTupleDictionary = _getCachedFullResolutionWaveSequence.Execute(_pendingFullResolutionWaveDownloadMeasurementId)
                Dim waveArgs As New FullResolutionWaveAvailableEventArgs(YukonDataDictionary.Convert(fullResolutionWave))
                RaiseEvent FullResolutionWaveAvailable(Me, waveArgs)
            Catch e As WaveNotFoundException
                RaiseEvent FullResolutionWaveMissing(Me, New FullResolutionWaveMissingEventArgs(_pendingFullResolutionWaveDownloadMeasurementId))
            Catch e As Exception
                Throw New FullResolutionWaveDownloadFailedException("Error while downloading full resolution wave", e)
            Finally
                DettachFromFullResolutionWaveDownloadSequenceProgressChanged()
                ' The flag and the id are reset together, so a later DownloadWave starts from a
                ' clean request.
                _downloadingFullResolutionWaveIsPending = False
                _pendingFullResolutionWaveDownloadMeasurementId = -1
            End Try
        End Sub

        ''' <summary>
        ''' Publishes ReanalizingRawDataState first, then passes the sequence's result unchanged to
        ''' ReanalizingRawDataFinished. Failures are not translated here, so what happens to them
        ''' depends on the catch clauses in Execute.
        ''' </summary>
        Private Sub ExecuteReanalizeRawData()
            Log.Log(LogLevel.Trace, "Enter")
            PopulateState(New ReanalizingRawDataState)
            Try
                Dim result = _reanalizeRawDataSequence.Execute(_pendingReanalizeRawDataSettings)
                RaiseEvent ReanalizingRawDataFinished(Me, New YukonDataEventArgs(result))
            Finally
                _reanalizeRawDataIsPending = False
                _pendingReanalizeRawDataSettings = Nothing
            End Try
        End Sub

        Private Sub ExecuteUpdateMeasurementProfileLibrary()
            Log.Log(LogLevel.Trace, "Enter")
            Try
                _updateMeasurementProfileLibrarySequence.Execute()
            Finally
                _updateMeasurementProfileLibraryIsPending = False
            End Try
        End Sub

        ''' <summary>
        ''' Each file transfer step sends the shared _fileTransferParameters and hands the device
        ''' response to its own event. If a step throws FileTransferException, Execute maps it to
        ''' FileTransferFailedErrorState.
        ''' </summary>
        Private Sub ExecuteFileTransferInitialize()
            Log.Log(LogLevel.Trace, "Enter")
            Try
                Dim response As YukonDataDictionary = _fileTransferInitializeSequence.Execute(_fileTransferParameters)
                RaiseEvent FileTransferInitialized(Me, New YukonDataEventArgs(response))
            Finally
                _fileTransferInitializeIsPending = False
            End Try
        End Sub

        Private Sub ExecuteFileTransfer()
            Log.Log(LogLevel.Trace, "Enter")
            Try
                Dim response As YukonDataDictionary = _fileTransferSequence.Execute(_fileTransferParameters)
                RaiseEvent FileTransferred(Me, New YukonDataEventArgs(response))
            Finally
                _fileTransferIsPending = False
            End Try
        End Sub

        Private Sub ExecuteFileTransferFinalize()
            Log.Log(LogLevel.Trace, "Enter")
            Try
                Dim response As YukonDataDictionary = _fileTransferFinalizeSequence.Execute(_fileTransferParameters)
                RaiseEvent FileTransferFinalized(Me, New YukonDataEventArgs(response))
            Finally
                _fileTransferFinalizeIsPending = False
            End Try
        End Sub

        ''' <summary>
        ''' Abort sends no parameters and leaves _fileTransferParameters as it was.
        ''' </summary>
        Private Sub ExecuteFileTransferAbort()
            Log.Log(LogLevel.Trace, "Enter")
            Try
                Dim response As YukonDataDictionary = _fileTransferAbortSequence.Execute()
                RaiseEvent FileTransferAborted(Me, New YukonDataEventArgs(response))
            Finally
                _fileTransferAbortIsPending = False
            End Try
        End Sub

        ''' <summary>
        ''' Battery, trigger-mode and zero-stabilizing data are forwarded whenever present,
        ''' independently of each other and of the branch that follows. After that, exactly one case
        ''' is handled, in this priority: a pressed power button, a sleep state, waiting cached
        ''' measurements, or a digitizer state. For example, a poll holding both SysSleepState and
        ''' DigitizerState handles only the sleep state, so the settings refresh and real-time
        ''' results are skipped on that poll.
        ''' </summary>
        Private Sub ExecuteGetState()
            Dim tuple = _getStateSequence.Execute

            If HasBattery(tuple) Then
                HandleBatteryState(tuple)
            End If

            If HasTriggerMode(tuple) Then
                HandleTriggerMode(tuple)
            End If

            If HasRemainingZeroStabilizingCountdownDuration(tuple) Then
                HandleRemainingZeroStabilizingCountdownDuration(tuple)
            End If

            If IsSwitchedOffByUser(tuple) Then
                HandleSwitchedOffByUser()
            ElseIf HasSleepState(tuple) Then
                HandleSleepState(tuple)
            ElseIf AreCachedMeasurementsAvailable(tuple) Then
                ' While the device reports cached measurements, each poll retrieves results
                ' instead of handling DigitizerState.
                QueryCache()
            ElseIf HasDigitizerState(tuple) Then
                HandleDigitizerState(tuple)
            End If

        End Sub

        Private Shared Function HasTriggerMode(ByVal tuples As IdTupleDictionary) As Boolean
            Return tuples.ContainsKey(TriggerModeToken)
        End Function

        ''' <summary>
        ''' Copies only the trigger-mode entry into a new dictionary, so listeners receive just that
        ''' value. The Count check repeats the HasTriggerMode test the caller already made.
        ''' </summary>
        Private Sub HandleTriggerMode(ByVal tuples As IdTupleDictionary)
            Dim changedTuple = New IdTupleDictionary
            If tuples.ContainsKey(TriggerModeToken) Then
                changedTuple.Add(TriggerModeToken, tuples.Item(TriggerModeToken))
            End If
            If changedTuple.Count > 0 Then
                RaiseEvent TriggerModeDataChanged(Me, New YukonDataEventArgs(YukonDataDictionary.Convert(changedTuple)))
            End If

        End Sub

        ''' <summary>
        ''' True if any one of the four battery keys is present.
        ''' </summary>
        Private Shared Function HasBattery(ByVal tuples As IdTupleDictionary) As Boolean
            Return tuples.ContainsKey(BatteryLevelToken) OrElse tuples.ContainsKey(BatteryIsChargingToken) OrElse tuples.ContainsKey(BatteryHasErrorToken) OrElse tuples.ContainsKey(BatteryChargeToken)
        End Function

        ''' <summary>
        ''' Builds a dictionary from whichever of the four battery entries the poll contained. For
        ''' example, a poll with only SysBatteryLevel and SysBatteryIsCharging yields a two-entry
        ''' event, and every other key in the poll is left out.
        ''' </summary>
        Private Sub HandleBatteryState(ByVal tuples As IdTupleDictionary)
            Dim params = New IdTupleDictionary

            If tuples.ContainsKey(BatteryChargeToken) Then
                params.Add(BatteryChargeToken, tuples.Item(BatteryChargeToken))
            End If

            If tuples.ContainsKey(BatteryLevelToken) Then
                params.Add(BatteryLevelToken, tuples.Item(BatteryLevelToken))
            End If

            If tuples.ContainsKey(BatteryIsChargingToken) Then
                params.Add(BatteryIsChargingToken, tuples.Item(BatteryIsChargingToken))
            End If

            If tuples.ContainsKey(BatteryHasErrorToken) Then
                params.Add(BatteryHasErrorToken, tuples.Item(BatteryHasErrorToken))
            End If

            If params.Count > 0 Then
                RaiseEvent BatteryDataChanged(Me, New YukonDataEventArgs(YukonDataDictionary.Convert(params)))
            End If

        End Sub

        Private Shared Function HasRemainingZeroStabilizingCountdownDuration(ByVal tuples As IdTupleDictionary) As Boolean
            Return tuples.ContainsKey(RemainingZeroStabilizingDurationToken)
        End Function

        ''' <summary>
        ''' Forwards only the remaining-duration entry, in the same way HandleTriggerMode forwards
        ''' the trigger mode.
        ''' </summary>
        Private Sub HandleRemainingZeroStabilizingCountdownDuration(ByVal tuples As IdTupleDictionary)
            Dim changedTuple = New IdTupleDictionary
            If tuples.ContainsKey(RemainingZeroStabilizingDurationToken) Then
                changedTuple.Add(RemainingZeroStabilizingDurationToken, tuples.Item(RemainingZeroStabilizingDurationToken))
            End If
            If changedTuple.Count > 0 Then
                RaiseEvent ZeroStabilizingCountdownDurationDataChanged(Me, New YukonDataEventArgs(YukonDataDictionary.Convert(changedTuple)))
            End If
        End Sub

        ''' <summary>
        ''' Needs both the key and a value that CBool converts to True. A present key whose value
        ''' converts to False falls through to the sleep, cache and digitizer checks.
        ''' </summary>
        Private Shared Function IsSwitchedOffByUser(ByVal tuples As IdTupleDictionary) As Boolean
            Return tuples.ContainsKey(WasPowerButtonPressedToken) AndAlso CBool(tuples.Item(WasPowerButtonPressedToken))
        End Function

        Private Shared Function HasSleepState(ByVal tuples As IdTupleDictionary) As Boolean
            Return tuples.ContainsKey(SleepStateToken)
        End Function

        Private Shared Function HasDigitizerState(ByVal tuples As IdTupleDictionary) As Boolean
            Return tuples.ContainsKey(DigitizerStateToken)
        End Function

        ''' <summary>
        ''' Execute does not catch this exception, so a switched-off host ends the Execute call with
        ''' HostIsSwitchedOffByUserException.
        ''' </summary>
        Private Shared Sub HandleSwitchedOffByUser()
            Throw New HostIsSwitchedOffByUserException
        End Sub

        ''' <summary>
        ''' Maps the reported string through SysStateMap.Default. Powering down and imminent sleep
        ''' are thrown as exceptions that Execute does not catch, and a pending sleep is published
        ''' together with its countdown. Any other mapped state is ignored, and an unmapped string
        ''' is only logged.
        ''' </summary>
        Private Sub HandleSleepState(ByVal tuples As IdTupleDictionary)
            Dim sleepState As String = CStr(tuples.Item(SleepStateToken))
            Log.Log(LogLevel.Debug, "Sleep State: {0}", sleepState)

            If SysStateMap.Default.ContainsKey(sleepState) Then
                Dim currentState = SysStateMap.Default.Item(sleepState)
                If TypeOf currentState Is HostIsPoweringDownErrorState Then
                    Throw New HostIsPoweringDownException
                ElseIf TypeOf currentState Is SleepImminentErrorState Then
                    Throw New HostIsEnteringSleepModeException
                ElseIf TypeOf currentState Is SleepPendingState Then
                    PopulateState(currentState)
                    PopulateSleepTime(tuples)
                End If
            Else
                Log.Log(LogLevel.Warning, "Unsupported Sleep State: {0}", sleepState)
            End If

        End Sub

        ''' <summary>
        ''' Raises PendingSleepTimeDataChanged only when the countdown key is present. CInt rounds a
        ''' fractional value to the nearest integer, with ties going to the even one.
        ''' </summary>
        Private Sub PopulateSleepTime(ByVal tuples As IdTupleDictionary)
            If tuples.ContainsKey(SecondsUntilSleepingToken) Then
                Dim secondsUntilSleeping As Integer = CInt(tuples.Item(SecondsUntilSleepingToken))
                Log.Log(LogLevel.Debug, "Seconds until sleeping: {0}", secondsUntilSleeping)
                Dim newTuples As New IdTupleDictionary
                newTuples.Add(SecondsUntilSleepingToken, secondsUntilSleeping)

                RaiseEvent PendingSleepTimeDataChanged(Me, New YukonDataEventArgs(YukonDataDictionary.Convert(newTuples)))
            End If
        End Sub

        ''' <summary>
        ''' A missing key or a count of zero or less gives False. For example,
        ''' CountOfCachedMeasurements = 0 falls through to digitizer handling, while 3 leads to
        ''' QueryCache.
        ''' </summary>
        Private Shared Function AreCachedMeasurementsAvailable(ByVal tuples As IdTupleDictionary) As Boolean
            Dim areAvailable = False
            If tuples.ContainsKey(CountOfCachedMeasurementsToken) Then
                Dim numberOfCachedMeasurements As Integer = CInt(tuples.Item(CountOfCachedMeasurementsToken))
                areAvailable = numberOfCachedMeasurements > 0
            End If
            Return areAvailable
        End Function

        ''' <summary>
        ''' Publishes RetrievingResultsState by raising StateChanged directly, then fetches one
        ''' cached result set and reports it through FinishedMeasurement. The next poll's cache
        ''' count decides whether another fetch follows.
        ''' </summary>
        Private Sub QueryCache()
            Log.Log(LogLevel.Trace, "Enter")
            RaiseEvent StateChanged(Me, New YukonStateChangedEventArgs(New RetrievingResultsState))
            Dim results As IdTupleDictionary = _getCachedMeasurementSequence.Execute
            RaiseEvent FinishedMeasurement(Me, New YukonDataEventArgs(YukonDataDictionary.Convert(results)))
        End Sub

        ''' <summary>
        ''' The order of steps matters: the settings refresh is decided and performed before any
        ''' error is thrown, so a DigitizerErrorState can trigger a settings fetch first. An error
        ''' state leaves by exception, so its StateChanged is raised by Execute, and _lastState
        ''' keeps its earlier value. An unmapped state string is only logged and changes nothing.
        ''' </summary>
        Private Sub HandleDigitizerState(ByVal tuples As IdTupleDictionary)
            Dim digitizerState = CStr(tuples.Item(DigitizerStateToken))
            Log.Log(LogLevel.Trace, "Enter::{0}", digitizerState)
            If DigitizerStateMap.Default.ContainsKey(digitizerState) Then
                Dim currentState As YukonStateBase = DigitizerStateMap.Default.Item(digitizerState)

                ' Arms the automatic refresh when HasStateChanged is true for
                ' ReadingCalibrationState. ReadingCalibrationState is not among the states
                ' CanUpdateSettings accepts, so the fetch waits for a later poll, unless an
                ' external request is already pending.
                If HasStateChanged(Of ReadingCalibrationState)(currentState) Then
                    _getSettingsIsPending = True
                End If

                If CanUpdateSettings(currentState) Then
                    ExecuteGetSettings()
                End If

                If TypeOf currentState Is DigitizerErrorState Then
                    ThrowDigitizerErrorException(tuples)
                End If
                PopulateState(currentState)
                ' Real-time results are processed only in MeasuringState. In every other state
                ' they are ignored, and _lastRealTimeResults keeps its value.
                If CanPopulateRealTimeResults(currentState, tuples) Then
                    HandleRealTimeResults(tuples)
                End If

                ' Assigned only after every check above has run while the previous value was still
                ' stored.
                _lastState = currentState
            Else
                Log.Log(LogLevel.Warning, "Unsupported State: {0}", digitizerState)
            End If
        End Sub

        Private Sub PopulateState(ByVal currentState As YukonStateBase)
            RaiseEvent StateChanged(Me, New YukonStateChangedEventArgs(currentState))
        End Sub

        Private Shared Function CanPopulateRealTimeResults(ByVal currentState As YukonStateBase, ByVal tuples As IdTupleDictionary) As Boolean
            Return TypeOf currentState Is MeasuringState AndAlso HasRealTimeResults(tuples)
        End Function

        ''' <summary>
        ''' VB gives AndAlso higher precedence than OrElse, so this reads as: (error state or one of
        ''' the four HasStateChanged checks) AndAlso _getSettingsIsPending, OrElse
        ''' _getSettingsExternalRequestIsPending. For example, after GetSettings even a plain
        ''' MeasuringState returns True. With only the automatic flag set, it takes a
        ''' DigitizerErrorState or a true HasStateChanged for ZeroInitializing, ZeroStabilizing,
        ''' Ready or Idle.
        ''' </summary>
        Private Function CanUpdateSettings(ByVal currentState As YukonStateBase) As Boolean
            Return (TypeOf currentState Is DigitizerErrorState OrElse _
                   HasStateChanged(Of ZeroInitializingState)(currentState) OrElse _
                   HasStateChanged(Of ZeroStabilizingState)(currentState) OrElse _
                   HasStateChanged(Of ReadyState)(currentState) OrElse _
                   HasStateChanged(Of IdleState)(currentState)) _
                       AndAlso _getSettingsIsPending OrElse _getSettingsExternalRequestIsPending
        End Function

        ''' <summary>
        ''' Always throws. It starts from a generic DigitizerErrorState and replaces it with the
        ''' state DigitizerStateMap gives for DigitizerErrorId, so error ids are looked up in the
        ''' same table as states. An absent key keeps the generic state, and an unknown id is logged
        ''' and keeps it too.
        ''' </summary>
        Private Shared Sub ThrowDigitizerErrorException(ByVal tuples As IdTupleDictionary)
            Log.Log(LogLevel.Trace, "Enter")
            Dim state As YukonStateBase = New DigitizerErrorState
            If tuples.ContainsKey(DigitizerErrorIdToken) Then
                Dim digitizerErrorId As String = CStr(tuples.Item(DigitizerErrorIdToken))
                If DigitizerStateMap.Default.ContainsKey(digitizerErrorId) Then
                    state = DigitizerStateMap.Default.Item(digitizerErrorId)
                Else
                    Log.Log(LogLevel.Warning, "Unsupported State: {0}", digitizerErrorId)
                End If
            End If
            Throw New DigitizerErrorException(state)
        End Sub

        ''' <summary>
        ''' Both flags are cleared before fetching, so a fetch that fails is not retried until
        ''' something sets a flag again. The returned arguments are raised unchanged as
        ''' SettingsChanged.
        ''' </summary>
        Private Sub ExecuteGetSettings()
            Log.Log(LogLevel.Trace, "Enter")
            _getSettingsIsPending = False
            _getSettingsExternalRequestIsPending = False
            Dim eventArgs As YukonSettingsChangedEventArgs = _getSettingsSequence.Execute
            RaiseEvent SettingsChanged(Me, eventArgs)
        End Sub

        Private Shared Function HasRealTimeResults(ByVal tuples As IdTupleDictionary) As Boolean
            Return tuples.ContainsKey(RealTimeResultsToken)
        End Function

        ''' <summary>
        ''' The nested RealTimeResults entry must itself be an IdTupleDictionary, otherwise
        ''' DirectCast throws InvalidCastException. The result is then classified: with no previous
        ''' results an exposure starts, a matching DgId updates the values, and a different DgId
        ''' replaces the old exposure.
        ''' </summary>
        Private Sub HandleRealTimeResults(ByVal tuples As IdTupleDictionary)
            Log.Log(LogLevel.Trace, "Enter")
            Dim results As YukonDataDictionary = YukonDataDictionary.Convert(DirectCast(tuples.Item(RealTimeResultsToken), IdTupleDictionary))
            If _lastRealTimeResults Is Nothing Then
                StartNewExposure(results)
            ElseIf HaveSameIds(_lastRealTimeResults, results) Then
                UpdateRealTimeValues(results)
            Else
                DiscardOldExposureAndStartNewExposure(results)
            End If
        End Sub

        ''' <summary>
        ''' Missing ids default to the different values -1 and -2, so two dictionaries that both
        ''' lack DgId never count as the same exposure. For example, DgId 7 then 7 is an update, 7
        ''' then 8 is a new exposure, and none then none is also a new exposure.
        ''' </summary>
        Private Shared Function HaveSameIds(ByVal a As YukonDataDictionary, ByVal b As YukonDataDictionary) As Boolean
            Dim aId As Long = -1
            If a.ContainsKey("DgId") Then
                aId = CLng(a.Item("DgId"))
            End If
            Dim bId As Long = -2
            If b.ContainsKey("DgId") Then
                bId = CLng(b.Item("DgId"))
            End If
            Return aId = bId
        End Function

        Private Sub StartNewExposure(ByVal results As YukonDataDictionary)
            Log.Log(LogLevel.Trace, "Enter")
            _lastRealTimeResults = results
            RaiseEvent NewExposureStarted(Me, New YukonDataEventArgs(_lastRealTimeResults))
        End Sub

        Private Sub UpdateRealTimeValues(ByVal results As YukonDataDictionary)
            Log.Log(LogLevel.Trace, "Enter")
            _lastRealTimeResults = results
            RaiseEvent RealTimeValuesUpdated(Me, New YukonDataEventArgs(_lastRealTimeResults))
        End Sub

        ''' <summary>
        ''' Has the same effect as StartNewExposure. The old exposure is dropped without an event of
        ''' its own, and listeners see only NewExposureStarted.
        ''' </summary>
        Private Sub DiscardOldExposureAndStartNewExposure(ByVal results As YukonDataDictionary)
            Log.Log(LogLevel.Trace, "Enter")
            _lastRealTimeResults = results
            RaiseEvent NewExposureStarted(Me, New YukonDataEventArgs(_lastRealTimeResults))
        End Sub

        ''' <summary>
        ''' The handler is added and removed with the same AddressOf target on the same instance,
        ''' which is what lets RemoveHandler find it.
        ''' </summary>
        Private Sub AttachToFullResolutionWaveDownloadSequenceProgressChanged()
            AddHandler _cachedFullResolutionWaveDownloadProgressChangedSequence.ProgressChanged, AddressOf OnFullResolutionWaveDownloadProgressChanged
        End Sub

        Private Sub DettachFromFullResolutionWaveDownloadSequenceProgressChanged()
            RemoveHandler _cachedFullResolutionWaveDownloadProgressChangedSequence.ProgressChanged, AddressOf OnFullResolutionWaveDownloadProgressChanged
        End Sub

        ''' <summary>
        ''' Forwards the original sender rather than Me, and passes on only the Progress value.
        ''' </summary>
        Private Sub OnFullResolutionWaveDownloadProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
            RaiseEvent FullResolutionWaveDownloadProgressChanged(sender, New FullResolutionWaveDownloadProgressChangedEventArgs(e.Progress))
        End Sub

    End Class
End Namespace
