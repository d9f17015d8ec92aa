' Runs a wrapped sequence over and over until it is cancelled, pausing one cycle time after each
' run, and presents itself as that same sequence to callers. Execute attaches handlers to every
' event of the body, loops on the _cancelationPending flag, and in its Finally clears the flag and
' detaches the handlers again. Commands such as recording, settings, wave downloads and file
' transfers pass straight through to the body. Cancel and Execute meet only through
' _cancelationPending, which Cancel sets and the loop reads between runs. While that flag is set,
' the body's state changes are not passed on.
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace Sequences
Public Class LoopSequence
    Implements IAmAYukonSequence

    ''' <summary>
    ''' Set by Cancel and read by the loop in Execute before and after each body run. Cleared by
    ''' Reset and by Execute's Finally, so one cancellation ends only one Execute call.
    ''' </summary>
    Private _cancelationPending As Boolean
    Private ReadOnly _loopBody As IAmAYukonSequence
    ''' <summary>
    ''' Passed unchanged to _threadSleeper.Sleep, both for the pause between loop runs and for the
    ''' wait inside Cancel. The two-argument constructor uses 300.
    ''' </summary>
    Private ReadOnly _cycleTime As Integer
    ''' <summary>
    ''' All waiting goes through this sleeper, so the loop's timing is set by whatever
    ''' implementation is injected.
    ''' </summary>
    Private ReadOnly _threadSleeper As ICanSleep

    ' IReportAYukonState
    Public Event StateChanged As EventHandler(Of YukonStateChangedEventArgs) Implements IReportAYukonState.StateChanged

    ' IRecordMeasurements
    Public Event NewExposureStarted As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.NewExposureStarted
    Public Event RealTimeValuesUpdated As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.RealTimeValuesUpdated
    Public Event FinishedMeasurement As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.FinishedMeasurement

    ' IReportYukonSettings
    Public Event SettingsChanged As EventHandler(Of YukonSettingsChangedEventArgs) Implements IReportYukonSettings.SettingsChanged

    ' IReportFullResolutionWaves
    Public Event FullResolutionWaveAvailable As EventHandler(Of FullResolutionWaveAvailableEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveAvailable
    Public Event FullResolutionWaveMissing As EventHandler(Of FullResolutionWaveMissingEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveMissing
    Public Event FullResolutionWaveDownloadProgressChanged As EventHandler(Of FullResolutionWaveDownloadProgressChangedEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveDownloadProgressChanged

    ' IReportBatteryData
    Public Event BatteryDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportBatteryData.BatteryDataChanged

    ' IReportPendingSleepTimeData
    Public Event PendingSleepTimeDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportPendingSleepTimeData.PendingSleepTimeDataChanged

    ' IReportTriggerModeData
    Public Event TriggerModeDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportTriggerModeData.TriggerModeDataChanged

    ' IReportZeroStabilizingCountdownDurationData
    Public Event ZeroStabilizingCountdownDurationDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportZeroStabilizingCountdownDurationData.ZeroStabilizingCountdownDurationDataChanged

    ' ICanReanalizeRawData
    Public Event ReanalizingRawDataFinishedEvent As EventHandler(Of YukonDataEventArgs) Implements ICanReanalizeRawData.ReanalizingRawDataFinished

    ' ICanInitializeFileTransfer
    Public Event FileTransferInitialized As EventHandler(Of YukonDataEventArgs) Implements ICanInitializeFileTransfer.FileTransferInitialized

    ' ICanTransferAFile
    Public Event FileTransferred As EventHandler(Of YukonDataEventArgs) Implements ICanTransferAFile.FileTransferred

    ' ICanFinalizeFileTransfer
    Public Event FileTransferFinalized As EventHandler(Of YukonDataEventArgs) Implements ICanFinalizeFileTransfer.FileTransferFinalized

    ' ICanAbortFileTransfer
    Public Event FileTransferAborted As EventHandler(Of YukonDataEventArgs) Implements ICanAbortFileTransfer.FileTransferAborted


    ''' <summary>
    ''' Uses a cycle time of 300 for the same sleeper.
    ''' </summary>
    Public Sub New(loopBody As IAmAYukonSequence, threadSleeper As ICanSleep)
        Me.New(loopBody, 300, threadSleeper)
    End Sub

    ''' <summary>
    ''' Stores the arguments without checking them.
    ''' </summary>
    Public Sub New(loopBody As IAmAYukonSequence, cycleTime As Integer, threadSleeper As ICanSleep)
        _loopBody = loopBody
        _cycleTime = cycleTime
        _threadSleeper = threadSleeper
    End Sub

    ''' <summary>
    ''' Resets the body as well as the flag. This undoes a Cancel that was made before Execute
    ''' started, which would otherwise make the next Execute end at once.
    ''' </summary>
    Public Sub Reset() Implements ICanBeReset.Reset
        _loopBody.Reset()
        _cancelationPending = False
    End Sub

    ''' <summary>
    ''' Only raises the flag and does not call the body's Cancel, so a body run already in progress
    ''' finishes before the loop sees the flag. The caller is then held for one full cycle time.
    ''' Example with a cycle of 300: Cancel arrives 100 into the loop's pause, the loop wakes 200
    ''' later and exits, and Cancel returns 100 after that. If the body is still running, Cancel can
    ''' return before the loop has stopped.
    ''' </summary>
    Public Sub Cancel() Implements ICanCancelSequences.Cancel
        _cancelationPending = True
        _threadSleeper.Sleep(_cycleTime)
    End Sub

    ''' <summary>
    ''' Each command is forwarded directly whether or not Execute is running.
    ''' </summary>
    Public Sub SetSettings(settings As YukonDataDictionary) Implements ICanSetYukonSettings.SetSettings
        _loopBody.SetSettings(settings)
    End Sub

    ''' <summary>
    ''' Any event the body raises in reply to a forwarded command reaches this class's subscribers
    ''' only if Execute is running at that moment. Outside Execute no handlers are attached.
    ''' </summary>
    Public Sub GetSettings() Implements ICanGetYukonSettings.GetSettings
        _loopBody.GetSettings()
    End Sub

    Public Sub SkipZeroStabilizing() Implements ICanSkipZeroStabilizing.SkipZeroStabilizing
        _loopBody.SkipZeroStabilizing()
    End Sub

    ''' <summary>
    ''' Progress, available and missing wave events from the body are passed on only while Execute
    ''' is running.
    ''' </summary>
    Public Sub DownloadWave(measurementId As Integer) Implements ICanDownloadFullResolutionWaves.DownloadWave
        _loopBody.DownloadWave(measurementId)
    End Sub

    Public Sub CancelWaveDownload() Implements ICanDownloadFullResolutionWaves.CancelWaveDownload
        _loopBody.CancelWaveDownload()
    End Sub

    Public Sub CancelPendingSleep() Implements ICanCancelPendingSleep.CancelPendingSleep
        _loopBody.CancelPendingSleep()
    End Sub

    Public Sub StartManualRecording() Implements ICanManualRecordMeasurements.StartManualRecording
        _loopBody.StartManualRecording()
    End Sub

    Public Sub StopManualRecording() Implements ICanManualRecordMeasurements.StopManualRecording
        _loopBody.StopManualRecording()
    End Sub

    Public Sub StartRecording() Implements IRecordMeasurements.StartRecording
        _loopBody.StartRecording()
    End Sub

    Public Sub StopRecording() Implements IRecordMeasurements.StopRecording
        _loopBody.StopRecording()
    End Sub

    Public Sub ReanalizeRawData(settings As YukonDataDictionary) Implements ICanReanalizeRawData.ReanalizeRawData
        _loopBody.ReanalizeRawData(settings)
    End Sub

    Public Sub UpdateMeasurementProfileLibrary() Implements ICanUpdateMeasurementProfileLibrary.UpdateMeasurementProfileLibrary
        _loopBody.UpdateMeasurementProfileLibrary()
    End Sub

    ''' <summary>
    ''' The four file-transfer commands are forwarded one to one. Their Initialized, Transferred,
    ''' Finalized and Aborted events come back through the matching handlers near the end of the
    ''' class.
    ''' </summary>
    Public Sub InitializeFileTransfer(parameters As YukonDataDictionary) Implements ICanInitializeFileTransfer.InitializeFileTransfer
        _loopBody.InitializeFileTransfer(parameters)
    End Sub

    Public Sub TransferFile(parameters As YukonDataDictionary) Implements ICanTransferAFile.TransferFile
        _loopBody.TransferFile(parameters)
    End Sub

    Public Sub FinalizeFileTransfer(parameters As YukonDataDictionary) Implements ICanFinalizeFileTransfer.FinalizeFileTransfer
        _loopBody.FinalizeFileTransfer(parameters)
    End Sub

    Public Sub AbortFileTransfer() Implements ICanAbortFileTransfer.AbortFileTransfer
        _loopBody.AbortFileTransfer()
    End Sub

    ''' <summary>
    ''' Blocks the calling thread until a cancellation is seen. Returns only after Cancel, or when
    ''' the body's Execute throws; in that case the Finally still clears the flag and detaches the
    ''' handlers, and the exception reaches the caller.
    ''' </summary>
    Public Sub Execute() Implements ICanBeExecuted.Execute
        Try
            ' Handlers are attached only for the length of Execute, so the body's events are
            ' forwarded only while the loop runs.
            RegisterForLoopBodyEvents()
            ' Only the body is reset here, not this object's flag. A Cancel that came before
            ' Execute therefore gives zero runs, after which the Finally clears the flag.
            _loopBody.Reset()
            ' The flag is tested only between body runs, so one loop cycle is the body's run time
            ' plus _cycleTime.
            While Not _cancelationPending
                _loopBody.Execute()
                ' Skips the pause when Cancel came during the body's run, so the loop exits right
                ' after that run instead of sleeping one more cycle.
                If _cancelationPending = False Then
                    _threadSleeper.Sleep(_cycleTime)
                End If
            End While
        Finally
            ' Cleared before the handlers are detached, so StateChanged events the body raises
            ' later are again not held back by a stale flag.
            _cancelationPending = False
            UnregisterFromLoopBodyEvents()
        End Try
    End Sub

    ''' <summary>
    ''' Each handler added here is removed in UnregisterFromLoopBodyEvents, in a different order.
    ''' Adding an event to one list without the other would either leave the handler attached after
    ''' Execute ends, or attach it a second time on each Execute so every event would be raised
    ''' twice.
    ''' </summary>
    Private Sub RegisterForLoopBodyEvents()
        AddHandler _loopBody.StateChanged, AddressOf OnLoopBodyStateChangedEvent
        AddHandler _loopBody.NewExposureStarted, AddressOf OnLoopBodyNewExposureStartedEvent
        AddHandler _loopBody.RealTimeValuesUpdated, AddressOf OnLoopBodyRealTimeValuesUpdatedEvent
        AddHandler _loopBody.FinishedMeasurement, AddressOf OnLoopBodyFinishedMeasurementEvent
        AddHandler _loopBody.SettingsChanged, AddressOf OnLoopBodySettingsChangedEvent
        AddHandler _loopBody.FullResolutionWaveAvailable, AddressOf OnLoopBodyFullResolutionWaveAvailableEvent
        AddHandler _loopBody.FullResolutionWaveMissing, AddressOf OnLoopBodyFullResolutionWaveMissingEvent
        AddHandler _loopBody.FullResolutionWaveDownloadProgressChanged, AddressOf OnLoopBodyFullResolutionWaveDownloadProgressChangedEvent
        AddHandler _loopBody.BatteryDataChanged, AddressOf OnLoopBodyBatteryDataChangedEvent
        AddHandler _loopBody.PendingSleepTimeDataChanged, AddressOf OnLoopBodySleepTimeChangedEvent
        AddHandler _loopBody.TriggerModeDataChanged, AddressOf OnLoopBodyTriggerModeDataChangedEvent
        AddHandler _loopBody.ZeroStabilizingCountdownDurationDataChanged, AddressOf OnZeroStabilizingCountdownDurationDataChangedEvent
        AddHandler _loopBody.ReanalizingRawDataFinished, AddressOf OnReanalizingRawDataFinishedEvent
        AddHandler _loopBody.FileTransferInitialized, AddressOf OnFileTransferInitialized
        AddHandler _loopBody.FileTransferred, AddressOf OnFileTransferred
        AddHandler _loopBody.FileTransferFinalized, AddressOf OnFileTranferFinalized
        AddHandler _loopBody.FileTransferAborted, AddressOf OnFileTransferAborted
    End Sub

    ''' <summary>
    ''' Removes the same seventeen handlers that RegisterForLoopBodyEvents adds, so repeated Execute
    ''' calls never stack handlers.
    ''' </summary>
    Private Sub UnregisterFromLoopBodyEvents()
        RemoveHandler _loopBody.FinishedMeasurement, AddressOf OnLoopBodyFinishedMeasurementEvent
        RemoveHandler _loopBody.RealTimeValuesUpdated, AddressOf OnLoopBodyRealTimeValuesUpdatedEvent
        RemoveHandler _loopBody.NewExposureStarted, AddressOf OnLoopBodyNewExposureStartedEvent
        RemoveHandler _loopBody.StateChanged, AddressOf OnLoopBodyStateChangedEvent
        RemoveHandler _loopBody.SettingsChanged, AddressOf OnLoopBodySettingsChangedEvent
        RemoveHandler _loopBody.FullResolutionWaveAvailable, AddressOf OnLoopBodyFullResolutionWaveAvailableEvent
        RemoveHandler _loopBody.FullResolutionWaveMissing, AddressOf OnLoopBodyFullResolutionWaveMissingEvent
        RemoveHandler _loopBody.FullResolutionWaveDownloadProgressChanged, AddressOf OnLoopBodyFullResolutionWaveDownloadProgressChangedEvent
        RemoveHandler _loopBody.BatteryDataChanged, AddressOf OnLoopBodyBatteryDataChangedEvent
        RemoveHandler _loopBody.PendingSleepTimeDataChanged, AddressOf OnLoopBodySleepTimeChangedEvent
        RemoveHandler _loopBody.TriggerModeDataChanged, AddressOf OnLoopBodyTriggerModeDataChangedEvent
        RemoveHandler _loopBody.ZeroStabilizingCountdownDurationDataChanged, AddressOf OnZeroStabilizingCountdownDurationDataChangedEvent
        RemoveHandler _loopBody.ReanalizingRawDataFinished, AddressOf OnReanalizingRawDataFinishedEvent
        RemoveHandler _loopBody.FileTransferInitialized, AddressOf OnFileTransferInitialized
        RemoveHandler _loopBody.FileTransferred, AddressOf OnFileTransferred
        RemoveHandler _loopBody.FileTransferFinalized, AddressOf OnFileTranferFinalized
        RemoveHandler _loopBody.FileTransferAborted, AddressOf OnFileTransferAborted
    End Sub

    Private Sub OnLoopBodyStateChangedEvent(sender As Object, e As YukonStateChangedEventArgs)
        ' Once cancellation is pending, state changes from the body's final run are dropped. Only
        ' this event is filtered; all other events are still passed on until the handlers are
        ' detached.
        If _cancelationPending Then Return
        RaiseEvent StateChanged(sender, e)
    End Sub

    Private Sub OnLoopBodyNewExposureStartedEvent(sender As Object, e As YukonDataEventArgs)
        ' The body's sender is passed through unchanged, so subscribers see the body's sender
        ' rather than this LoopSequence. The same holds for every handler below.
        RaiseEvent NewExposureStarted(sender, e)
    End Sub

    Private Sub OnLoopBodyRealTimeValuesUpdatedEvent(sender As Object, e As YukonDataEventArgs)
        RaiseEvent RealTimeValuesUpdated(sender, e)
    End Sub

    Private Sub OnLoopBodyFinishedMeasurementEvent(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FinishedMeasurement(sender, e)
    End Sub

    Private Sub OnLoopBodySettingsChangedEvent(sender As Object, e As YukonSettingsChangedEventArgs)
        RaiseEvent SettingsChanged(sender, e)
    End Sub

    Private Sub OnLoopBodyFullResolutionWaveAvailableEvent(sender As Object, e As FullResolutionWaveAvailableEventArgs)
        RaiseEvent FullResolutionWaveAvailable(sender, e)
    End Sub

    Private Sub OnLoopBodyFullResolutionWaveMissingEvent(sender As Object, e As FullResolutionWaveMissingEventArgs)
        RaiseEvent FullResolutionWaveMissing(sender, e)
    End Sub

    Private Sub OnLoopBodyFullResolutionWaveDownloadProgressChangedEvent(sender As Object, e As FullResolutionWaveDownloadProgressChangedEventArgs)
        RaiseEvent FullResolutionWaveDownloadProgressChanged(sender, e)
    End Sub

    Private Sub OnLoopBodyBatteryDataChangedEvent(sender As Object, e As YukonDataEventArgs)
        RaiseEvent BatteryDataChanged(sender, e)
    End Sub

    Private Sub OnLoopBodySleepTimeChangedEvent(sender As Object, e As YukonDataEventArgs)
        RaiseEvent PendingSleepTimeDataChanged(sender, e)
    End Sub

    Private Sub OnLoopBodyTriggerModeDataChangedEvent(sender As Object, e As YukonDataEventArgs)
        RaiseEvent TriggerModeDataChanged(sender, e)
    End Sub

    Private Sub OnZeroStabilizingCountdownDurationDataChangedEvent(sender As Object, e As YukonDataEventArgs)
        RaiseEvent ZeroStabilizingCountdownDurationDataChanged(sender, e)
    End Sub

    Private Sub OnReanalizingRawDataFinishedEvent(sender As Object, e As YukonDataEventArgs)
        ' Raises the event that is declared here as ReanalizingRawDataFinishedEvent and that
        ' implements the interface's ReanalizingRawDataFinished.
        RaiseEvent ReanalizingRawDataFinishedEvent(sender, e)
    End Sub

    Private Sub OnFileTransferInitialized(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FileTransferInitialized(sender, e)
    End Sub

    Private Sub OnFileTransferred(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FileTransferred(sender, e)
    End Sub

    ''' <summary>
    ''' Bound to the body's FileTransferFinalized at registration and at removal under this same
    ''' name, so both places must change together.
    ''' </summary>
    Private Sub OnFileTranferFinalized(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FileTransferFinalized(sender, e)
    End Sub

    Private Sub OnFileTransferAborted(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FileTransferAborted(sender, e)
    End Sub

End Class
End Namespace
