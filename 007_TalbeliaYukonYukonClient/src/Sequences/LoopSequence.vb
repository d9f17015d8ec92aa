Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace Sequences
''' <summary>
''' Wraps one sequence and runs it in a loop, passing every command straight to it and re-raising
''' its events.
''' </summary>
Public Class LoopSequence
    Implements IAmAYukonSequence

    ''' <summary>
    ''' Set by Cancel and read by the loop and by the state-change handler. Execute and Reset set it
    ''' back to False.
    ''' </summary>
    Private _cancelationPending As Boolean
    Private ReadOnly _loopBody As IAmAYukonSequence
    ''' <summary>
    ''' Passed unchanged to the sleeper, both between cycles and in Cancel.
    ''' </summary>
    Private ReadOnly _cycleTime As Integer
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
    ''' Uses a cycle time of 300 in whatever unit the sleeper uses.
    ''' </summary>
    Public Sub New(loopBody As IAmAYukonSequence, threadSleeper As ICanSleep)
        Me.New(loopBody, 300, threadSleeper)
    End Sub

    Public Sub New(loopBody As IAmAYukonSequence, cycleTime As Integer, threadSleeper As ICanSleep)
        _loopBody = loopBody
        _cycleTime = cycleTime
        _threadSleeper = threadSleeper
    End Sub

    ''' <summary>
    ''' Also clears the cancel flag, so a Cancel the loop has not yet seen is discarded.
    ''' </summary>
    Public Sub Reset() Implements ICanBeReset.Reset
        _loopBody.Reset()
        _cancelationPending = False
    End Sub

    ''' <summary>
    ''' Only raises the flag. The running loop checks it between cycles, so an iteration already in
    ''' progress is not interrupted.
    ''' </summary>
    Public Sub Cancel() Implements ICanCancelSequences.Cancel
        _cancelationPending = True
        ' Blocks the caller for one cycle time, giving the loop that long to notice the flag.
        ' Execute's Finally may clear the flag again before this returns.
        _threadSleeper.Sleep(_cycleTime)
    End Sub

    ''' <summary>
    ''' Each command is forwarded directly whether or not Execute is running. If the body does not
    ''' implement the interface, the cast throws InvalidCastException.
    ''' </summary>
    Public Sub SetSettings(settings As YukonDataDictionary) Implements ICanSetYukonSettings.SetSettings
        CType(_loopBody, ICanSetYukonSettings).SetSettings(settings)
    End Sub

    Public Sub GetSettings() Implements ICanGetYukonSettings.GetSettings
        CType(_loopBody, ICanGetYukonSettings).GetSettings()
    End Sub

    Public Sub SkipZeroStabilizing() Implements ICanSkipZeroStabilizing.SkipZeroStabilizing
        CType(_loopBody, ICanSkipZeroStabilizing).SkipZeroStabilizing()
    End Sub

    Public Sub DownloadWave(measurementId As Integer) Implements ICanDownloadFullResolutionWaves.DownloadWave
        CType(_loopBody, ICanDownloadFullResolutionWaves).DownloadWave(measurementId)
    End Sub

    Public Sub CancelWaveDownload() Implements ICanDownloadFullResolutionWaves.CancelWaveDownload
        CType(_loopBody, ICanDownloadFullResolutionWaves).CancelWaveDownload()
    End Sub

    Public Sub CancelPendingSleep() Implements ICanCancelPendingSleep.CancelPendingSleep
        CType(_loopBody, ICanCancelPendingSleep).CancelPendingSleep()
    End Sub

    Public Sub StartManualRecording() Implements ICanManualRecordMeasurements.StartManualRecording
        CType(_loopBody, ICanManualRecordMeasurements).StartManualRecording()
    End Sub

    Public Sub StopManualRecording() Implements ICanManualRecordMeasurements.StopManualRecording
        CType(_loopBody, ICanManualRecordMeasurements).StopManualRecording()
    End Sub

    Public Sub StartRecording() Implements IRecordMeasurements.StartRecording
        CType(_loopBody, IRecordMeasurements).StartRecording()
    End Sub

    Public Sub StopRecording() Implements IRecordMeasurements.StopRecording
        CType(_loopBody, IRecordMeasurements).StopRecording()
    End Sub

    Public Sub ReanalizeRawData(settings As YukonDataDictionary) Implements ICanReanalizeRawData.ReanalizeRawData
        CType(_loopBody, ICanReanalizeRawData).ReanalizeRawData(settings)
    End Sub

    Public Sub UpdateMeasurementProfileLibrary() Implements ICanUpdateMeasurementProfileLibrary.UpdateMeasurementProfileLibrary
        CType(_loopBody, ICanUpdateMeasurementProfileLibrary).UpdateMeasurementProfileLibrary()
    End Sub

    Public Sub InitializeFileTransfer(parameters As YukonDataDictionary) Implements ICanInitializeFileTransfer.InitializeFileTransfer
        CType(_loopBody, ICanInitializeFileTransfer).InitializeFileTransfer(parameters)
    End Sub

    Public Sub TransferFile(parameters As YukonDataDictionary) Implements ICanTransferAFile.TransferFile
        CType(_loopBody, ICanTransferAFile).TransferFile(parameters)
    End Sub

    Public Sub FinalizeFileTransfer(parameters As YukonDataDictionary) Implements ICanFinalizeFileTransfer.FinalizeFileTransfer
        CType(_loopBody, ICanFinalizeFileTransfer).FinalizeFileTransfer(parameters)
    End Sub

    Public Sub AbortFileTransfer() Implements ICanAbortFileTransfer.AbortFileTransfer
        CType(_loopBody, ICanAbortFileTransfer).AbortFileTransfer()
    End Sub

    ''' <summary>
    ''' Runs the loop body repeatedly on the calling thread until Cancel is seen, then returns. An
    ''' exception from the body also ends the loop and propagates, after the Finally block has run.
    ''' </summary>
    Public Sub Execute() Implements ICanBeExecuted.Execute
        Try
            ' Handlers are attached only for the length of Execute, so the body's events are
            ' forwarded only while the loop runs. The body must implement every interface cast to
            ' here, or the cast throws before the first cycle.
            RegisterForLoopBodyEvents()
            ' The body is reset before the first cycle, so each Execute starts it from its reset
            ' state.
            _loopBody.Reset()
            While Not _cancelationPending
                _loopBody.Execute()
                ' Rechecked after the body so that a Cancel arriving during a cycle skips the wait
                ' and the loop exits at once.
                If _cancelationPending = False Then
                    _threadSleeper.Sleep(_cycleTime)
                End If
            End While
        Finally
            ' Clearing the flag on the way out lets the same instance be executed again after a
            ' cancel or an exception.
            _cancelationPending = False
            ' Unregistering casts to the same interfaces as registering. If a cast failed while
            ' registering, this one fails too and its exception replaces the first.
            UnregisterFromLoopBodyEvents()
        End Try
    End Sub

    Private Sub RegisterForLoopBodyEvents()
        AddHandler CType(_loopBody, IReportAYukonState).StateChanged, AddressOf OnLoopBodyStateChangedEvent
        AddHandler CType(_loopBody, IRecordMeasurements).NewExposureStarted, AddressOf OnLoopBodyNewExposureStartedEvent
        AddHandler CType(_loopBody, IRecordMeasurements).RealTimeValuesUpdated, AddressOf OnLoopBodyRealTimeValuesUpdatedEvent
        AddHandler CType(_loopBody, IRecordMeasurements).FinishedMeasurement, AddressOf OnLoopBodyFinishedMeasurementEvent
        AddHandler CType(_loopBody, IReportYukonSettings).SettingsChanged, AddressOf OnLoopBodySettingsChangedEvent
        AddHandler CType(_loopBody, IReportFullResolutionWaves).FullResolutionWaveAvailable, AddressOf OnLoopBodyFullResolutionWaveAvailableEvent
        AddHandler CType(_loopBody, IReportFullResolutionWaves).FullResolutionWaveMissing, AddressOf OnLoopBodyFullResolutionWaveMissingEvent
        AddHandler CType(_loopBody, IReportFullResolutionWaves).FullResolutionWaveDownloadProgressChanged, AddressOf OnLoopBodyFullResolutionWaveDownloadProgressChangedEvent
        AddHandler CType(_loopBody, IReportBatteryData).BatteryDataChanged, AddressOf OnLoopBodyBatteryDataChangedEvent
        AddHandler CType(_loopBody, IReportPendingSleepTimeData).PendingSleepTimeDataChanged, AddressOf OnLoopBodySleepTimeChangedEvent
        AddHandler CType(_loopBody, IReportTriggerModeData).TriggerModeDataChanged, AddressOf OnLoopBodyTriggerModeDataChangedEvent
        AddHandler CType(_loopBody, IReportZeroStabilizingCountdownDurationData).ZeroStabilizingCountdownDurationDataChanged, AddressOf OnZeroStabilizingCountdownDurationDataChangedEvent
        AddHandler CType(_loopBody, ICanReanalizeRawData).ReanalizingRawDataFinished, AddressOf OnReanalizingRawDataFinishedEvent
        AddHandler CType(_loopBody, ICanInitializeFileTransfer).FileTransferInitialized, AddressOf OnFileTransferInitialized
        AddHandler CType(_loopBody, ICanTransferAFile).FileTransferred, AddressOf OnFileTransferred
        AddHandler CType(_loopBody, ICanFinalizeFileTransfer).FileTransferFinalized, AddressOf OnFileTranferFinalized
        AddHandler CType(_loopBody, ICanAbortFileTransfer).FileTransferAborted, AddressOf OnFileTransferAborted
    End Sub

    ''' <summary>
    ''' The removal order differs from the registration order. Each removal matches one AddHandler
    ''' by event and method, so the order has no effect.
    ''' </summary>
    Private Sub UnregisterFromLoopBodyEvents()
        RemoveHandler CType(_loopBody, IRecordMeasurements).FinishedMeasurement, AddressOf OnLoopBodyFinishedMeasurementEvent
        RemoveHandler CType(_loopBody, IRecordMeasurements).RealTimeValuesUpdated, AddressOf OnLoopBodyRealTimeValuesUpdatedEvent
        RemoveHandler CType(_loopBody, IRecordMeasurements).NewExposureStarted, AddressOf OnLoopBodyNewExposureStartedEvent
        RemoveHandler CType(_loopBody, IReportAYukonState).StateChanged, AddressOf OnLoopBodyStateChangedEvent
        RemoveHandler CType(_loopBody, IReportYukonSettings).SettingsChanged, AddressOf OnLoopBodySettingsChangedEvent
        RemoveHandler CType(_loopBody, IReportFullResolutionWaves).FullResolutionWaveAvailable, AddressOf OnLoopBodyFullResolutionWaveAvailableEvent
        RemoveHandler CType(_loopBody, IReportFullResolutionWaves).FullResolutionWaveMissing, AddressOf OnLoopBodyFullResolutionWaveMissingEvent
        RemoveHandler CType(_loopBody, IReportFullResolutionWaves).FullResolutionWaveDownloadProgressChanged, AddressOf OnLoopBodyFullResolutionWaveDownloadProgressChangedEvent
        RemoveHandler CType(_loopBody, IReportBatteryData).BatteryDataChanged, AddressOf OnLoopBodyBatteryDataChangedEvent
        RemoveHandler CType(_loopBody, IReportPendingSleepTimeData).PendingSleepTimeDataChanged, AddressOf OnLoopBodySleepTimeChangedEvent
        RemoveHandler CType(_loopBody, IReportTriggerModeData).TriggerModeDataChanged, AddressOf OnLoopBodyTriggerModeDataChangedEvent
        RemoveHandler CType(_loopBody, IReportZeroStabilizingCountdownDurationData).ZeroStabilizingCountdownDurationDataChanged, AddressOf OnZeroStabilizingCountdownDurationDataChangedEvent
        RemoveHandler CType(_loopBody, ICanReanalizeRawData).ReanalizingRawDataFinished, AddressOf OnReanalizingRawDataFinishedEvent
        RemoveHandler CType(_loopBody, ICanInitializeFileTransfer).FileTransferInitialized, AddressOf OnFileTransferInitialized
        RemoveHandler CType(_loopBody, ICanTransferAFile).FileTransferred, AddressOf OnFileTransferred
        RemoveHandler CType(_loopBody, ICanFinalizeFileTransfer).FileTransferFinalized, AddressOf OnFileTranferFinalized
        RemoveHandler CType(_loopBody, ICanAbortFileTransfer).FileTransferAborted, AddressOf OnFileTransferAborted
    End Sub

    ''' <summary>
    ''' Only state changes are suppressed while cancelling. All other events pass through until
    ''' Execute unregisters.
    ''' </summary>
    Private Sub OnLoopBodyStateChangedEvent(sender As Object, e As YukonStateChangedEventArgs)
        If _cancelationPending Then Return
        ' Listeners receive the loop body as sender, not this LoopSequence. The same holds for
        ' every forwarded event.
        RaiseEvent StateChanged(sender, e)
    End Sub

    Private Sub OnLoopBodyNewExposureStartedEvent(sender As Object, e As YukonDataEventArgs)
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
        RaiseEvent ReanalizingRawDataFinishedEvent(sender, e)
    End Sub

    Private Sub OnFileTransferInitialized(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FileTransferInitialized(sender, e)
    End Sub

    Private Sub OnFileTransferred(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FileTransferred(sender, e)
    End Sub

    Private Sub OnFileTranferFinalized(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FileTransferFinalized(sender, e)
    End Sub

    Private Sub OnFileTransferAborted(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FileTransferAborted(sender, e)
    End Sub

End Class
End Namespace
