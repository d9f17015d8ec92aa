' Runs a wrapped sequence over and over until it is canceled, pausing for a fixed cycle time
' between runs through an injected sleeper. Commands such as settings, wave downloads, recording,
' sleep cancelation and zero-stabilizing skipping go straight to the wrapped body. Handlers for
' the body's events are attached only while Execute runs, and each event is re-raised with the
' body's original sender. Cancel sets a shared flag that the loop checks between runs. Execute's
' Finally block clears that flag and detaches the handlers whether the loop ends by cancelation or
' by an exception.
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Sequences
Public Class LoopSequence
    Implements IAmAKlondikeSequence
    ''' <summary>
    ''' Set by Cancel and read before each body run, before each pause, and when forwarding state
    ''' changes. Reset and the end of Execute both clear it.
    ''' </summary>
    Private _cancelationPending As Boolean

    Private ReadOnly _loopBody As IAmAKlondikeSequence
    ''' <summary>
    ''' Pause handed to the sleeper between body runs and again inside Cancel.
    ''' </summary>
    Private ReadOnly _cycleTime As Integer
    Private ReadOnly _threadSleeper As ICanSleep

    Public Sub New(ByVal loopBody As IAmAKlondikeSequence, ByVal threadSleeper As ICanSleep)
        ' Uses a default cycle time of 300, in whatever unit the sleeper takes.
        Me.New(loopBody, 300, threadSleeper)
    End Sub

    Public Sub New(ByVal loopBody As IAmAKlondikeSequence, ByVal cycleTime As Integer, ByVal threadSleeper As ICanSleep)
        _loopBody = loopBody
        _cycleTime = cycleTime
        _threadSleeper = threadSleeper
    End Sub

    ''' <summary>
    ''' Clearing the flag here lets a Cancel that arrived before Execute be discarded. Without this
    ''' Reset, such a Cancel makes the next Execute run the body zero times.
    ''' </summary>
    Public Sub Reset() Implements ICanBeReset.Reset
        _loopBody.Reset()
        _cancelationPending = False
    End Sub

    ''' <summary>
    ''' Only raises the flag, so a body run already in progress is not interrupted and the loop
    ''' exits at its next check. The caller is then blocked for one cycle time, about the length of
    ''' one pause in the loop.
    ''' </summary>
    Public Sub Cancel() Implements Contracts.ICanBeCanceled.Cancel
        _cancelationPending = True
        _threadSleeper.Sleep(_cycleTime)
    End Sub

    Public Sub SetSettings(ByVal settings As KlondikeDataDictionary) Implements ISetKlondikeSettings.SetSettings
        _loopBody.SetSettings(settings)
    End Sub

    Public Sub SkipZeroStabilizing() Implements ICanSkipZeroStabilizing.SkipZeroStabilizing
        _loopBody.SkipZeroStabilizing()
    End Sub

    Public Sub DownloadWave(ByVal measurementId As Integer) Implements ICanDownloadFullResolutionWaves.DownloadWave
        _loopBody.DownloadWave(measurementId)
    End Sub

    Public Sub CancelWaveDownload() Implements ICanDownloadFullResolutionWaves.CancelWaveDownload
        _loopBody.CancelWaveDownload()
    End Sub
    Public Sub CancelSleepPending() Implements ICanCancelPendingSleep.CancelSleepPending
        _loopBody.CancelSleepPending()
    End Sub
    Public Sub StartRecording() Implements ICanManualRecordMeasurements.StartRecording
        _loopBody.StartRecording()
    End Sub
    Public Sub StopRecording() Implements ICanManualRecordMeasurements.StopRecording
        _loopBody.StopRecording()
    End Sub

    ''' <summary>
    ''' Blocks the calling thread until a cancelation is seen, and does not return on its own. An
    ''' exception from the body ends the loop and propagates after the Finally cleanup.
    ''' </summary>
    Public Sub Execute() Implements ICanBeExecuted.Execute
        Try
            ' Handlers are attached before the first run so that events from that run reach this
            ' object's listeners.
            RegisterForLoopBodyEvents()

            ' The body is reset once per Execute and not between runs, so its state carries from
            ' one run to the next.
            _loopBody.Reset()
            ' The flag is tested before each run. If Cancel was called before Execute and no Reset
            ' followed, the body never runs.
            Do While (Not _cancelationPending)

                _loopBody.Execute()
        
                ' Skips the pause when Cancel arrived during the run. For example, a Cancel during
                ' the third run lets that run finish, skips the sleep, and the loop condition then
                ' ends the loop at once.
                If (Not _cancelationPending) Then
                    _threadSleeper.Sleep(_cycleTime)
                End If
            Loop
        Finally
            ' Clearing the flag here means the next Execute starts un-canceled, even after an
            ' exception.
            _cancelationPending = False
            ' Detaching means body events raised outside Execute are not forwarded, and a later
            ' Execute does not attach the handlers twice.
            UnregisterFromLoopBodyEvents()
        End Try
    End Sub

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
    End Sub
    ''' <summary>
    ''' Each RemoveHandler must name the same handler as its AddHandler, or the body keeps a live
    ''' subscription. The order of removal does not matter.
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
    End Sub

    ''' <summary>
    ''' Suppresses state changes once a cancelation is pending, for example those the body reports
    ''' while finishing its last run. The other events are forwarded regardless of the flag.
    ''' </summary>
    Private Sub OnLoopBodyStateChangedEvent(ByVal sender As Object, ByVal e As KlondikeStateChangedEventArgs)
        If (Not _cancelationPending) Then
            RaiseEvent StateChanged(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' The sender is passed through unchanged, so listeners see the body as the source rather than
    ''' this loop.
    ''' </summary>
    Private Sub OnLoopBodyNewExposureStartedEvent(ByVal sender As Object, ByVal e As KlondikeDataEventArgs)
        RaiseEvent NewExposureStarted(sender, e)
    End Sub
    Private Sub OnLoopBodyRealTimeValuesUpdatedEvent(ByVal sender As Object, ByVal e As KlondikeDataEventArgs)
        RaiseEvent RealTimeValuesUpdated(sender, e)
    End Sub
    Private Sub OnLoopBodyFinishedMeasurementEvent(ByVal sender As Object, ByVal e As KlondikeDataEventArgs)
        RaiseEvent FinishedMeasurement(sender, e)
    End Sub
    Private Sub OnLoopBodySettingsChangedEvent(ByVal sender As Object, ByVal e As KlondikeSettingsChangedEventArgs)
        RaiseEvent SettingsChanged(sender, e)
    End Sub
    Private Sub OnLoopBodyFullResolutionWaveAvailableEvent(ByVal sender As Object, ByVal e As FullResolutionWaveAvailableEventArgs)
        RaiseEvent FullResolutionWaveAvailable(sender, e)
    End Sub
    Private Sub OnLoopBodyFullResolutionWaveMissingEvent(ByVal sender As Object, ByVal e As FullResolutionWaveMissingEventArgs)
        RaiseEvent FullResolutionWaveMissing(sender, e)
    End Sub
    Private Sub OnLoopBodyFullResolutionWaveDownloadProgressChangedEvent(ByVal sender As Object, ByVal e As FullResolutionWaveDownloadProgressChangedEventArgs)
        RaiseEvent FullResolutionWaveDownloadProgressChanged(sender, e)
    End Sub
    Private Sub OnLoopBodyBatteryDataChangedEvent(ByVal sender As Object, ByVal e As KlondikeDataEventArgs)
        RaiseEvent BatteryDataChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Maps the body's PendingSleepTimeDataChanged event, which is the event this handler is
    ''' attached to despite its shorter name.
    ''' </summary>
    Private Sub OnLoopBodySleepTimeChangedEvent(ByVal sender As Object, ByVal e As KlondikeDataEventArgs)
        RaiseEvent PendingSleepTimeDataChanged(sender, e)
    End Sub
    Private Sub OnLoopBodyTriggerModeDataChangedEvent(ByVal sender As Object, ByVal e As KlondikeDataEventArgs)
        RaiseEvent TriggerModeDataChanged(sender, e)
    End Sub

    ''' <summary>
    ''' These events are raised only from the forwarding handlers above, so they fire only while
    ''' Execute is running.
    ''' </summary>
    Public Event StateChanged As EventHandler(Of KlondikeStateChangedEventArgs) Implements IReportAKlondikeState.StateChanged
    Public Event NewExposureStarted As EventHandler(Of KlondikeDataEventArgs) Implements IRecordKlondikeMeasurements.NewExposureStarted
    Public Event RealTimeValuesUpdated As EventHandler(Of KlondikeDataEventArgs) Implements IRecordKlondikeMeasurements.RealTimeValuesUpdated
    Public Event FinishedMeasurement As EventHandler(Of KlondikeDataEventArgs) Implements IRecordKlondikeMeasurements.FinishedMeasurement
    Public Event SettingsChanged As EventHandler(Of KlondikeSettingsChangedEventArgs) Implements IReportKlondikeSettings.SettingsChanged
    Public Event FullResolutionWaveAvailable As EventHandler(Of FullResolutionWaveAvailableEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveAvailable
    Public Event FullResolutionWaveMissing As EventHandler(Of FullResolutionWaveMissingEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveMissing
    Public Event FullResolutionWaveDownloadProgressChanged As EventHandler(Of FullResolutionWaveDownloadProgressChangedEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveDownloadProgressChanged
    Public Event BatteryDataChanged As EventHandler(Of KlondikeDataEventArgs) Implements IReportBatteryData.BatteryDataChanged
    Public Event PendingSleepTimeDataChanged As EventHandler(Of KlondikeDataEventArgs) Implements IReportPendingSleepTimeData.PendingSleepTimeDataChanged
    Public Event TriggerModeDataChanged As EventHandler(Of KlondikeDataEventArgs) Implements IReportTriggerModeData.TriggerModeDataChanged
End Class
End Namespace
