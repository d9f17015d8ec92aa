' Runs one measurement session against a device by executing a start sequence, a long-running loop
' sequence and a stop sequence in that order, all on the thread that calls Start, and publishes
' every step through State and StateChanged. Exceptions from each phase are logged and turned into
' a specific error or offline state, usually after a best-effort run of the stop sequence. While
' the loop runs, its events are re-raised with this client as sender, and its state changes
' replace the client's own. Stop only marks the session as disconnecting and cancels the loop,
' which lets the blocked Start go on to its stop phase. Settings, recording and action calls are
' passed to the loop sequence, some of them first checked against the current state.
Imports System.Diagnostics.CodeAnalysis
Imports System.IO
Imports System.Net.Sockets
Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
Imports Talbelia.Klondike.KlondikeClient.Sequences
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts.Exceptions

Public Class KlondikeClient : Implements IControlAKlondikeSession, IReportAKlondikeState, IRecordKlondikeMeasurements,
    IReportKlondikeSettings, ISetKlondikeSettings, ICanSkipZeroStabilizing, ICanDownloadFullResolutionWaves,
    IReportFullResolutionWaves, IReportBatteryData, ICanCancelPendingSleep, IReportPendingSleepTimeData, IReportTriggerModeData, ICanManualRecordMeasurements, IAmAKlondikeClient
    Private Shared ReadOnly Log As New Obdedex.LogWrapper.Logger(GetType(KlondikeClient).FullName)
    Private ReadOnly _startSequence As ICanBeExecuted
    Private ReadOnly _loopSequence As IAmAKlondikeSequence
    Private ReadOnly _stopSequence As ICanBeExecuted
    ''' <summary>
    ''' Chooses how the stop phase behaves after the loop ends. Start sets it to True. Stop sets it
    ''' to False only when cancelling from ReconnectingState, and then InvokeStopSequence goes
    ''' straight to OfflineState without running the stop sequence.
    ''' </summary>
    Private _stopRegularlyAfterCancel As Boolean
    Private _state As KlondikeStateBase

    ''' <summary>
    ''' Every assignment raises StateChanged, even when the new state has the same type as the old
    ''' one. Handlers run synchronously on the assigning thread, which may be the thread raising the
    ''' loop sequence's events.
    ''' </summary>
    Property State As KlondikeStateBase Implements IAmAKlondikeClient.State
        Get
            Return _state
        End Get
        Private Set
            _state = Value
            RaiseEvent StateChanged(Me, New KlondikeStateChangedEventArgs(_state))
        End Set
    End Property

    ''' <summary>
    ''' Builds the three sequences from the device commands. The loop is wrapped in LoopSequence,
    ''' and both it and the sequence factory get a sleep dependency resolved through
    ''' DependencyFactory. Throws ArgumentNullException if either argument is Nothing.
    ''' </summary>
    Public Sub New(commandsTransporter As ITransportCommands, commandsFactory As ICommandsFactory)
        If commandsTransporter Is Nothing Then
            Throw New ArgumentNullException(NameOf(commandsTransporter))
        End If
        If commandsFactory Is Nothing Then
            Throw New ArgumentNullException(NameOf(commandsFactory))
        End If

        Dim commands = commandsFactory.GetCommands(commandsTransporter)
        Dim factory As New KlondikeSequenceFactory(commands, DependencyFactory.GetDependency(Of ICanSleep)())
        Dim loopSequence = factory.CreateKlondikeSequence()
        _startSequence = factory.StartSequence
        _loopSequence = New LoopSequence(loopSequence, DependencyFactory.GetDependency(Of ICanSleep)())
        _stopSequence = factory.StopSequence

        _state = New OfflineState
    End Sub

    ''' <summary>
    ''' Takes ready-made sequences, with no null checks, and starts offline just like the other
    ''' constructor.
    ''' </summary>
    Public Sub New(startSequence As ICanBeExecuted, loopSequence As IAmAKlondikeSequence, stopSequence As ICanBeExecuted)
        _startSequence = startSequence
        _loopSequence = loopSequence
        _stopSequence = stopSequence
        _state = New OfflineState
    End Sub

#Region "Operation"

    Public Event StateChanged As EventHandler(Of KlondikeStateChangedEventArgs) Implements IReportAKlondikeState.StateChanged

    ''' <summary>
    ''' Blocks until all three phases have finished, so it returns only after the loop has been
    ''' cancelled or has failed. Throws CommandNotAllowedException when KlondikeInteractionStateMap
    ''' forbids "Start" in the current state. Exception types not caught by the phase methods
    ''' propagate to the caller.
    ''' </summary>
    Public Sub Start() Implements IControlAKlondikeSession.Start
        If KlondikeInteractionStateMap.IsNotAllowed(State, "Start") Then
            Throw New CommandNotAllowedException("Start", State.GetType().Name)
        End If

        ' Resets the flag so that a Stop issued during reconnection in an earlier session does not
        ' make this session skip its stop sequence.
        _stopRegularlyAfterCancel = True
        InvokeStartSequence()
        InvokeLoopSequence()
        InvokeStopSequence()
    End Sub

    ''' <summary>
    ''' On success the state goes from ConnectingState to ConnectedState. IO, socket and timeout
    ''' failures only set an error state and do not run the stop sequence. Digitizer and protocol
    ''' errors try the stop sequence first and then set the error state.
    ''' </summary>
    Private Sub InvokeStartSequence()
        Try
            State = New ConnectingState
            _startSequence.Execute()
            State = New ConnectedState
        Catch ex As IOException
            Log.Log(LogLevel.Warn, GetHashCode() & "::Exception occurred while connecting:", ex)
            HandleIoException(ex)
        Catch ex As WrappedSocketException
            Log.Log(LogLevel.Warn, GetHashCode() & "::Exception occurred while connecting:", ex)
            HandleSocketException(ex)
        Catch ex As TimeoutException
            Log.Log(LogLevel.Warn, GetHashCode() & "::Exception occurred while connecting:", ex)
            State = New ConnectionAbortedState
        Catch ex As DigitizerErrorException
            Log.Log(LogLevel.Warn, GetHashCode() & "::Exception occurred while connecting:", ex)
            StopWithState(ex.State)
        Catch ex As MeasurementProtocolException
            Log.Log(LogLevel.Warn, GetHashCode() & "::Exception occurred while connecting:", ex)
            HandleKlondikeProtocolException(ex)
        End Try
    End Sub

    Private Sub InvokeLoopSequence()
        ' TypeOf ... Is also matches types derived from OfflineState, so the loop is skipped for
        ' any state of that family.
        If TypeOf (State) Is OfflineState Then
            Exit Sub
        End If

        ' Catch clauses are tested from top to bottom. If any of these exception types derives
        ' from another type in the list, it must stay above that type or it will never be reached.
        ' Every handler runs the stop sequence through StopWithState or
        ' HandleKlondikeProtocolException and then sets the matching state.
        Try
            ' Subscribes inside the Try so the Finally block always unsubscribes, even if Execute
            ' throws. Because handlers are attached fresh for each Start, repeated sessions do not
            ' stack duplicate subscriptions.
            RegisterForLoopSequenceEvents()
            ' Blocks until the loop sequence returns, either after Cancel from Stop or by
            ' throwing.
            _loopSequence.Execute()
        Catch ex As DigitizerErrorException
            Log.Log(LogLevel.Warn, "Exception occurred while connected:", ex)
            StopWithState(ex.State)
        Catch ex As OfflineAfterRawReplayFinishedException
            Log.Log(LogLevel.Warn, "Exception occurred while connected:", ex)
            StopWithState(New OfflineAfterRawReplayFinishedState)
        Catch ex As OfflineAfterProfileMeasurementCountReachedException
            Log.Log(LogLevel.Warn, "Exception occurred while connected:", ex)
            StopWithState(New OfflineAfterProfileMeasurementCountReachedState)
        Catch ex As ApplyingSettingsFailedException
            Log.Log(LogLevel.Warn, "Exception occurred while connected:", ex)
            StopWithState(New ApplyingSettingsFailedState)
        Catch ex As MeasurementProtocolException
            Log.Log(LogLevel.Warn, "Exception occurred while connected:", ex)
            HandleKlondikeProtocolException(ex)
        Catch ex As KlondikeHostIsSwitchedOffByUserException
            Log.Log(LogLevel.Warn, "Exception occurred while connected:", ex)
            StopWithState(New NuggetIsSwitchedOffState)
        Catch ex As KlondikeHostIsEnteringSleepModeException
            Log.Log(LogLevel.Warn, "Exception occurred while connected:", ex)
            StopWithState(New SleepImminentState)
        Catch ex As KlondikeHostIsPoweringDownException
            Log.Log(LogLevel.Warn, "Exception occurred while connected:", ex)
            StopWithState(New NuggetIsPoweringDownState)
        Catch ex As FullResolutionWaveDownloadFailedException
            Log.Log(LogLevel.Warn, "Exception occurred while connected:", ex)
            StopWithState(New DownloadingWaveFailedState)
        Finally
            UnregisterFromLoopSequenceEvents()
        End Try
    End Sub

    Private Sub RegisterForLoopSequenceEvents()
        AddHandler _loopSequence.StateChanged,
                   AddressOf OnLoopSequenceStateChangedEvent
        AddHandler _loopSequence.NewExposureStarted,
                   AddressOf OnLoopSequenceNewExposureStartedEvent
        AddHandler _loopSequence.RealTimeValuesUpdated,
                   AddressOf OnLoopSequenceRealTimeValuesUpdatedEvent
        AddHandler _loopSequence.FinishedMeasurement,
                   AddressOf OnLoopSequenceFinishedMeasurementEvent
        AddHandler _loopSequence.SettingsChanged,
                   AddressOf OnLoopSequenceSettingsChangedEvent
        AddHandler _loopSequence.FullResolutionWaveAvailable,
                   AddressOf OnLoopSequenceFullResolutionWaveAvailableEvent
        AddHandler _loopSequence.FullResolutionWaveMissing,
                   AddressOf OnLoopSequenceFullResolutionWaveMissingEvent
        AddHandler _loopSequence.FullResolutionWaveDownloadProgressChanged,
                   AddressOf OnLoopSequenceFullResolutionWaveDownloadProgressChangedEvent
        AddHandler _loopSequence.BatteryDataChanged, AddressOf OnLoopSequenceBatteryDataChangedEvent
        AddHandler _loopSequence.PendingSleepTimeDataChanged, AddressOf OnLoopSequencePendingSleepTimeChangedEvent
        AddHandler _loopSequence.TriggerModeDataChanged, AddressOf OnLoopSequenceTriggerModeDataChangedEvent
    End Sub

    ''' <summary>
    ''' Must remove exactly the eleven handlers added in RegisterForLoopSequenceEvents. The removal
    ''' order does not matter, but a handler added there and missing here would keep firing in later
    ''' sessions.
    ''' </summary>
    Private Sub UnregisterFromLoopSequenceEvents()
        RemoveHandler _loopSequence.FinishedMeasurement,
                      AddressOf OnLoopSequenceFinishedMeasurementEvent
        RemoveHandler _loopSequence.RealTimeValuesUpdated,
                      AddressOf OnLoopSequenceRealTimeValuesUpdatedEvent
        RemoveHandler _loopSequence.NewExposureStarted,
                      AddressOf OnLoopSequenceNewExposureStartedEvent
        RemoveHandler _loopSequence.StateChanged,
                      AddressOf OnLoopSequenceStateChangedEvent
        RemoveHandler _loopSequence.SettingsChanged,
                      AddressOf OnLoopSequenceSettingsChangedEvent
        RemoveHandler _loopSequence.FullResolutionWaveAvailable,
                      AddressOf OnLoopSequenceFullResolutionWaveAvailableEvent
        RemoveHandler _loopSequence.FullResolutionWaveMissing,
                      AddressOf OnLoopSequenceFullResolutionWaveMissingEvent
        RemoveHandler _loopSequence.FullResolutionWaveDownloadProgressChanged,
                      AddressOf OnLoopSequenceFullResolutionWaveDownloadProgressChangedEvent
        RemoveHandler _loopSequence.BatteryDataChanged,
                      AddressOf OnLoopSequenceBatteryDataChangedEvent
        RemoveHandler _loopSequence.PendingSleepTimeDataChanged,
                      AddressOf OnLoopSequencePendingSleepTimeChangedEvent
        RemoveHandler _loopSequence.TriggerModeDataChanged,
                      AddressOf OnLoopSequenceTriggerModeDataChangedEvent
    End Sub

    <SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")>
    Private Sub InvokeStopSequence()
        If Not _stopRegularlyAfterCancel Then
            State = New OfflineState
        End If

        If TypeOf (State) Is OfflineState Then
            Exit Sub
        End If

        Try
            State = New DisconnectingState
            _stopSequence.Execute()
            State = New OfflineState
        Catch ex As Exception
            Log.Log(LogLevel.Warn, "Exception occurred while disconnecting:", ex)
            State = New DisconnectingFailedState
        End Try
    End Sub

    <SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")>
    Private Sub StopWithState(offlineState As KlondikeStateBase)
        Try
            _stopSequence.Execute()
        Catch ex As Exception
            Log.Log(LogLevel.Warn, "Exception during handling first exception:", ex)
        Finally
            State = offlineState
        End Try
    End Sub

#Region "RaiseSequenceEvents"

    ''' <summary>
    ''' The loop sequence's own state becomes the client's state and is re-announced through
    ''' StateChanged. It can therefore overwrite states set here, such as DisconnectingState set by
    ''' Stop.
    ''' </summary>
    Private Sub OnLoopSequenceStateChangedEvent(sender As Object, e As KlondikeStateChangedEventArgs)
        State = e.State
    End Sub

    ''' <summary>
    ''' Each handler in this region re-raises the loop sequence's event with Me as sender, so
    ''' subscribers see the client instead of the inner sequence. They fire only while
    ''' InvokeLoopSequence has the handlers attached.
    ''' </summary>
    Public Event NewExposureStarted As EventHandler(Of KlondikeDataEventArgs) Implements IRecordKlondikeMeasurements.NewExposureStarted

    Private Sub OnLoopSequenceNewExposureStartedEvent(sender As Object, e As KlondikeDataEventArgs)
        RaiseEvent NewExposureStarted(Me, e)
    End Sub

    Public Event RealTimeValuesUpdated As EventHandler(Of KlondikeDataEventArgs) Implements IRecordKlondikeMeasurements.RealTimeValuesUpdated

    Private Sub OnLoopSequenceRealTimeValuesUpdatedEvent(sender As Object, e As KlondikeDataEventArgs)
        RaiseEvent RealTimeValuesUpdated(Me, e)
    End Sub

    Public Event FinishedMeasurement As EventHandler(Of KlondikeDataEventArgs) Implements IRecordKlondikeMeasurements.FinishedMeasurement

    Private Sub OnLoopSequenceFinishedMeasurementEvent(sender As Object, e As KlondikeDataEventArgs)
        RaiseEvent FinishedMeasurement(Me, e)
    End Sub

    Public Event SettingsChanged As EventHandler(Of KlondikeSettingsChangedEventArgs) Implements IReportKlondikeSettings.SettingsChanged

    Private Sub OnLoopSequenceSettingsChangedEvent(sender As Object, e As KlondikeSettingsChangedEventArgs)
        RaiseEvent SettingsChanged(Me, e)
    End Sub

    Public Event FullResolutionWaveAvailable As EventHandler(Of FullResolutionWaveAvailableEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveAvailable

    Private Sub OnLoopSequenceFullResolutionWaveAvailableEvent(sender As Object, e As FullResolutionWaveAvailableEventArgs)
        RaiseEvent FullResolutionWaveAvailable(Me, e)
    End Sub

    Public Event FullResolutionWaveMissing As EventHandler(Of FullResolutionWaveMissingEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveMissing

    Private Sub OnLoopSequenceFullResolutionWaveMissingEvent(sender As Object, e As FullResolutionWaveMissingEventArgs)
        RaiseEvent FullResolutionWaveMissing(Me, e)
    End Sub

    Public Event FullResolutionWaveDownloadProgressChanged As EventHandler(Of FullResolutionWaveDownloadProgressChangedEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveDownloadProgressChanged

    Private Sub OnLoopSequenceFullResolutionWaveDownloadProgressChangedEvent(sender As Object, e As FullResolutionWaveDownloadProgressChangedEventArgs)
        RaiseEvent FullResolutionWaveDownloadProgressChanged(Me, e)
    End Sub

    Public Event BatteryDataChanged As EventHandler(Of KlondikeDataEventArgs) Implements IReportBatteryData.BatteryDataChanged

    Private Sub OnLoopSequenceBatteryDataChangedEvent(sender As Object, e As KlondikeDataEventArgs)
        RaiseEvent BatteryDataChanged(Me, e)
    End Sub

    Public Event PendingSleepTimeDataChanged As EventHandler(Of KlondikeDataEventArgs) Implements IReportPendingSleepTimeData.PendingSleepTimeDataChanged

    Private Sub OnLoopSequencePendingSleepTimeChangedEvent(sender As Object, e As KlondikeDataEventArgs)
        RaiseEvent PendingSleepTimeDataChanged(Me, e)
    End Sub

    Public Event TriggerModeDataChanged As EventHandler(Of KlondikeDataEventArgs) Implements IReportTriggerModeData.TriggerModeDataChanged

    Private Sub OnLoopSequenceTriggerModeDataChangedEvent(sender As Object, e As KlondikeDataEventArgs)
        RaiseEvent TriggerModeDataChanged(Me, e)
    End Sub

#End Region 'RaiseSequenceEvents

#Region "HandleException"

    ''' <summary>
    ''' Maps the socket error code to a state without running the stop sequence. A refused
    ''' connection gives HostNotFoundErrorState, a timeout gives NuggetNotFoundErrorState, an
    ''' aborted connection gives ConnectionAbortedState, and any other code, for example a reset
    ''' connection, gives ConnectionErrorState.
    ''' </summary>
    Private Sub HandleSocketException(ex As WrappedSocketException)
        If ex.ErrorCode = SocketError.ConnectionRefused Then
            State = New HostNotFoundErrorState
        ElseIf ex.ErrorCode = SocketError.TimedOut Then
            State = New NuggetNotFoundErrorState
        ElseIf ex.ErrorCode = SocketError.ConnectionAborted Then
            State = New ConnectionAbortedState
        Else
            State = New ConnectionErrorState
        End If
    End Sub

    ''' <summary>
    ''' Only the direct inner exception is examined. A WrappedSocketException nested two levels
    ''' down, or any other cause, ends in ConnectionErrorState.
    ''' </summary>
    Private Sub HandleIoException(ex As IOException)
        If ex.InnerException IsNot Nothing AndAlso TypeOf (ex.InnerException) Is WrappedSocketException Then
            HandleSocketException(TryCast(ex.InnerException, WrappedSocketException))
        Else
            State = New ConnectionErrorState
        End If
    End Sub

    <SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")>
    Private Sub HandleKlondikeProtocolException(protocolException As MeasurementProtocolException)
        Dim errorState = MapProtocolExceptionToErrorState(protocolException)
        Try
            _stopSequence.Execute()
        Catch ex As Exception
            Log.Log(LogLevel.Warn, "Exception during handling first exception:", ex)
        Finally
            State = errorState
        End Try
    End Sub

    ''' <summary>
    ''' The four reply and packet parsing exception types, and any type derived from them, give
    ''' CommunicationErrorState. Every other MeasurementProtocolException falls back to
    ''' ConnectionErrorState.
    ''' </summary>
    Private Shared Function MapProtocolExceptionToErrorState(ex As MeasurementProtocolException) As KlondikeStateBase
        Dim errorState As KlondikeStateBase = New ConnectionErrorState

        If TypeOf (ex) Is CommandErrorInReplyException Then
            errorState = New CommunicationErrorState
        ElseIf TypeOf (ex) Is PacketProtocolException Then
            errorState = New CommunicationErrorState
        ElseIf TypeOf (ex) Is PacketSizeOutOfRangeException Then
            errorState = New CommunicationErrorState
        ElseIf TypeOf (ex) Is PacketSizeParseException Then
            errorState = New CommunicationErrorState
        End If
        Return errorState
    End Function

#End Region 'HandleException

    ''' <summary>
    ''' Does not wait for the session to end, since the actual disconnect happens in Start's stop
    ''' phase once the loop returns. Calling it while offline only logs a warning.
    ''' </summary>
    Public Sub [Stop]() Implements IControlAKlondikeSession.Stop
        Log.Log(LogLevel.Trace, "Enter")

        If TypeOf (State) Is OfflineState Then
            Log.Warn("Already offline")
            Exit Sub
        End If

        ' Remembers whether the cancellation interrupted a reconnection, so that
        ' InvokeStopSequence can skip the stop sequence in that case.
        If TypeOf (State) Is ReconnectingState Then
            _stopRegularlyAfterCancel = False
        Else
            _stopRegularlyAfterCancel = True
        End If

        ' Sets DisconnectingState before cancelling so that observers see it at once, even though
        ' the loop may still be finishing its current step.
        State = New DisconnectingState
        _loopSequence.Cancel()
    End Sub

#End Region 'Operation

#Region "Settings"

    ''' <summary>
    ''' Throws CommandNotAllowedException when the current state forbids "SetSettings". Otherwise
    ''' the dictionary is passed unchanged to the loop sequence.
    ''' </summary>
    Public Sub SetSettings(settings As KlondikeDataDictionary) Implements ISetKlondikeSettings.SetSettings
        If KlondikeInteractionStateMap.IsNotAllowed(State, "SetSettings") Then
            Throw New CommandNotAllowedException("SetSettings", State.GetType().Name)
        End If

        _loopSequence.SetSettings(settings)
    End Sub

#End Region 'Settings

#Region "Actions"

    ''' <summary>
    ''' These actions are not checked against KlondikeInteractionStateMap here. Whether they are
    ''' valid in the current state is left to the loop sequence.
    ''' </summary>
    Public Sub SkipZeroStabilizing() Implements ICanSkipZeroStabilizing.SkipZeroStabilizing
        _loopSequence.SkipZeroStabilizing()
    End Sub

    Public Sub DownloadWave(measurementId As Integer) Implements ICanDownloadFullResolutionWaves.DownloadWave
        _loopSequence.DownloadWave(measurementId)
    End Sub

    Public Sub CancelWaveDownload() Implements ICanDownloadFullResolutionWaves.CancelWaveDownload
        _loopSequence.CancelWaveDownload()
    End Sub

    Public Sub CancelSleepPending() Implements ICanCancelPendingSleep.CancelSleepPending
        _loopSequence.CancelSleepPending()
    End Sub

#End Region 'Actions

    ''' <summary>
    ''' Throws CommandNotAllowedException unless "StartRecording" is allowed in the current state,
    ''' then delegates to the loop sequence.
    ''' </summary>
    Public Sub StartRecording() Implements ICanManualRecordMeasurements.StartRecording
        If KlondikeInteractionStateMap.IsNotAllowed(State, "StartRecording") Then
            Throw New CommandNotAllowedException("StartRecording", State.GetType().Name)
        End If

        _loopSequence.StartRecording()
    End Sub

    ''' <summary>
    ''' Checked against the map under its own "StopRecording" entry, separately from StartRecording,
    ''' before delegating to the loop sequence.
    ''' </summary>
    Public Sub StopRecording() Implements ICanManualRecordMeasurements.StopRecording
        If KlondikeInteractionStateMap.IsNotAllowed(State, "StopRecording") Then
            Throw New CommandNotAllowedException("StopRecording", State.GetType().Name)
        End If

        _loopSequence.StopRecording()
    End Sub

End Class
