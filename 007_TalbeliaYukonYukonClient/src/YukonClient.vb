' Runs a connection to a digitizer as three sequences: an open sequence, a long-running loop
' sequence, and a close sequence. Start runs them one after another on the caller's thread. Every
' change of the client State raises StateChanged, and exceptions from each step are turned into
' error states instead of being rethrown. While the loop sequence runs, its events are re-raised
' as this client's events. Stop cancels the loop and leaves a flag that decides how the close step
' ends the run, and the remaining public commands pass through to the loop sequence, some only
' after a per-state permission check.
Imports Obdedex.LogWrapper
Imports System.IO
Imports System.Net.Sockets
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonClient.Contracts.Exceptions
Imports Talbelia.Yukon.YukonClient.Sequences
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions


''' <summary>
''' Holds one connection lifecycle. `_state` and `_stopRegularlyAfterCancel` are shared by Start,
''' which runs the sequences, and by Stop and the loop's StateChanged handler, which can change them
''' while Start is still inside the loop step.
''' </summary>
Public Class YukonClient
    Implements IAmAYukonClient

#Region "Logging"
    ''' <summary>
    ''' Holds the <see cref="Logger"/> of this class.
    ''' </summary>
    Private Shared ReadOnly _log As Logger = New Logger(GetType(YukonClient).FullName)
#End Region

#Region "Events"

    ''' <summary>
    ''' Raised from the State setter and again from OnLoopSequenceStateChangedEvent, so it reports
    ''' transitions made by the client itself and transitions reported by the loop sequence.
    ''' </summary>
    Public Event StateChanged As EventHandler(Of YukonStateChangedEventArgs) Implements IReportAYukonState.StateChanged
    ''' <summary>
    ''' This event and the ones below fire only while the loop sequence runs, because the handlers
    ''' that re-raise them are attached just before the loop executes and removed as soon as it
    ''' ends.
    ''' </summary>
    Public Event NewExposureStarted As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.NewExposureStarted
    Public Event RealTimeValuesUpdated As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.RealTimeValuesUpdated
    Public Event FinishedMeasurement As EventHandler(Of YukonDataEventArgs) Implements IRecordMeasurements.FinishedMeasurement
    Public Event SettingsChanged As EventHandler(Of YukonSettingsChangedEventArgs) Implements IReportYukonSettings.SettingsChanged
    Public Event FullResolutionWaveAvailable As EventHandler(Of FullResolutionWaveAvailableEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveAvailable
    Public Event FullResolutionWaveMissing As EventHandler(Of FullResolutionWaveMissingEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveMissing
    Public Event FullResolutionWaveDownloadProgressChanged As EventHandler(Of FullResolutionWaveDownloadProgressChangedEventArgs) Implements IReportFullResolutionWaves.FullResolutionWaveDownloadProgressChanged
    Public Event BatteryDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportBatteryData.BatteryDataChanged
    Public Event PendingSleepTimeDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportPendingSleepTimeData.PendingSleepTimeDataChanged
    Public Event TriggerModeDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportTriggerModeData.TriggerModeDataChanged
    Public Event ZeroStabilizingCountdownDurationDataChanged As EventHandler(Of YukonDataEventArgs) Implements IReportZeroStabilizingCountdownDurationData.ZeroStabilizingCountdownDurationDataChanged
    Public Event ReanalizingRawDataFinished As EventHandler(Of YukonDataEventArgs) Implements ICanReanalizeRawData.ReanalizingRawDataFinished
    Public Event FileTransferInitialized As EventHandler(Of YukonDataEventArgs) Implements ICanInitializeFileTransfer.FileTransferInitialized
    Public Event FileTransferred As EventHandler(Of YukonDataEventArgs) Implements ICanTransferAFile.FileTransferred
    Public Event FileTransferFinalized As EventHandler(Of YukonDataEventArgs) Implements ICanFinalizeFileTransfer.FileTransferFinalized
    Public Event FileTransferAborted As EventHandler(Of YukonDataEventArgs) Implements ICanAbortFileTransfer.FileTransferAborted
#End Region

    ''' <inheritdoc/>
    Public Property State As YukonStateBase Implements IAmAYukonClient.State
        Get
            Return _state
        End Get
        Private Set(value As YukonStateBase)
            _state = value
            ' Every assignment raises the event, even when the new state has the same type as the
            ' old one. Handlers run synchronously on whichever path made the assignment: Start,
            ' Stop or a loop sequence event.
            RaiseEvent StateChanged(Me, New YukonStateChangedEventArgs(_state))
        End Set
    End Property

    ''' <summary>
    ''' Executed at the start of every Start call. If it throws, InvokeOpenConnectionSequence sets
    ''' an error state in place of OnlineState.
    ''' </summary>
    Private _openConnectionSequence As ICanBeExecuted
    ''' <summary>
    ''' Receives every forwarded command and is the source of all re-raised events. Stop cancels it
    ''' through its Cancel method.
    ''' </summary>
    Private _loopSequence As IAmAYukonSequence
    ''' <summary>
    ''' Executed by the close step after a normal loop exit. StopWithState and
    ''' HandleProtocolException also execute it when they handle an error.
    ''' </summary>
    Private _closeConnectionSequence As ICanBeExecuted
    Private _state As YukonStateBase
    ''' <summary>
    ''' Read by InvokeCloseConnectionSequence to choose between running the close sequence and going
    ''' straight to OfflineState. Start sets it to True, and Stop sets it to False only when State
    ''' is ReconnectingState.
    ''' </summary>
    Private _stopRegularlyAfterCancel As Boolean

    ''' <summary>
    '''     Constructor, creates an instance of the Yukon client, using a set of commands
    ''' </summary>
    ''' <param name="commandsTransporter"></param>
    ''' <param name="commandsFactory"></param>
    Public Sub New(commandsTransporter As ITransportCommands, commandsFactory As ICommandsFactory)
        If commandsTransporter Is Nothing Then Throw New ArgumentNullException(NameOf(commandsTransporter))
        If commandsFactory Is Nothing Then Throw New ArgumentNullException(NameOf(commandsFactory))

        ' The factory builds the command set on top of the transporter. The sequences created
        ' below share that command set, so they all use the same connection.
        Dim commands = commandsFactory.GetCommands(commandsTransporter)
        Dim sequenceFactory = New YukonSequenceFactory(commands, YukonDependencyFactory.GetDependency(Of ICanSleep)())
        Dim sequence = sequenceFactory.CreateYukonSequence
        _openConnectionSequence = sequenceFactory.OpenConnectionSequence
        ' The base sequence from the factory is wrapped in a LoopSequence, and the wrapper is what
        ' the client executes, cancels and listens to. It receives its own sleep dependency from a
        ' separate GetDependency call.
        _loopSequence = New LoopSequence(sequence, YukonDependencyFactory.GetDependency(Of ICanSleep)())
        _closeConnectionSequence = sequenceFactory.CloseConnectionSequence
        ' Assigned to the field, not the property, so no StateChanged is raised during
        ' construction.
        _state = New OfflineState
    End Sub

    ''' <summary>
    '''     Creates an instance of the Yukon client, using an open connection, loop and close connection sequence
    ''' </summary>
    ''' <param name="openConnectionSequence"></param>
    ''' <param name="loopSequence"></param>
    ''' <param name="closeConnectionSequence"></param>
    Public Sub New(openConnectionSequence As ICanBeExecuted, loopSequence As IAmAYukonSequence, closeConnectionSequence As ICanBeExecuted)
        ' Takes ready-made sequences instead of building them from a transporter and factory. All
        ' three are required, and the client starts in OfflineState here as well.
        If openConnectionSequence Is Nothing Then Throw New ArgumentNullException(NameOf(openConnectionSequence))
        If loopSequence Is Nothing Then Throw New ArgumentNullException(NameOf(loopSequence))
        If closeConnectionSequence Is Nothing Then Throw New ArgumentNullException(NameOf(closeConnectionSequence))

        _openConnectionSequence = openConnectionSequence
        _loopSequence = loopSequence
        _closeConnectionSequence = closeConnectionSequence
        _state = New OfflineState
    End Sub

    Public Sub Start() Implements IAmAYukonClient.Start
        ' YukonInteractionStateMap decides from the current state and the command name whether the
        ' call is allowed. The name string has to match the key the map uses, and the exception
        ' reports the state by its type name.
        If YukonInteractionStateMap.IsNotAllowed(State, "Start") Then
            Throw New CommandNotAllowedException("Start", State.GetType.Name)
        End If

        ' Start Sequence and enter Loop
        _stopRegularlyAfterCancel = True
        ' Each step checks State before doing work, so the order matters. The open step sets
        ' Online or an error state, the loop step skips itself on OfflineState, and the close step
        ' skips itself on OfflineState.
        InvokeOpenConnectionSequence()
        ' Exception types that InvokeLoopSequence does not catch leave Start here, after the loop
        ' handlers are removed, and in that case the close step does not run.
        InvokeLoopSequence()
        InvokeCloseConnectionSequence()
    End Sub

    ''' <summary>
    ''' Moves the state from Connecting to Online around the open sequence. Socket, IO and timeout
    ''' failures only set a connection error state. DigitizerErrorException and protocol failures
    ''' also run the close sequence before their state is set.
    ''' </summary>
    Private Sub InvokeOpenConnectionSequence()
        Try
            ' Perform CONNECT action
            State = New ConnectingState
            _openConnectionSequence.Execute()
            State = New OnlineState
        Catch ioException As IOException
            ' The hash code prefix tells log lines of different client instances apart.
            _log.Log(LogLevel.Debug, $"{GetHashCode()}::Exception occurred while connecting:", ioException)
            ' Delegates to HandleIoException, which checks for a socket cause before choosing a
            ' state.
            HandleIoException(ioException)
        Catch socketException As WrappedSocketException
            _log.Log(LogLevel.Debug, $"{GetHashCode()}::Exception occurred while connecting:", socketException)
            HandleSocketException(socketException)
        Catch timeoutException As TimeoutException
            _log.Log(LogLevel.Debug, $"{GetHashCode()}::Exception occurred while connecting:", timeoutException)
            ' A timeout while opening is reported with the same state as a socket
            ' ConnectionAborted.
            State = New ConnectionAbortedErrorState
        Catch ex As DigitizerErrorException
            _log.Log(LogLevel.Debug, $"{GetHashCode()}::Exception occurred while connecting:", ex)
            ' DigitizerErrorException carries the state to end in, and StopWithState applies it
            ' after attempting the close sequence.
            StopWithState(ex.State)
        Catch ex As MeasurementProtocolException
            _log.Log(LogLevel.Debug, $"{GetHashCode()}::Exception occurred while connecting:", ex)
            HandleProtocolException(ex)
        End Try
    End Sub

    Private Sub InvokeLoopSequence()
        ' An OfflineState at this point means the run should not enter the loop, so the loop
        ' sequence never executes.
        If TypeOf State Is OfflineState Then
            ' Most likely a call to Stop during reconnect loop.
            _log.Log(LogLevel.Debug, $"Skipping Loop Sequence because of Offline State: {State}")
            Return
        End If

        Try
            ' Handlers are attached right before Execute and always removed in the Finally block,
            ' including after a Return from a Catch. Because of this, repeated Start calls never
            ' stack duplicate subscriptions.
            RegisterForLoopSequenceEvents()
            _loopSequence.Execute()
        Catch exception As MeasurementProtocolException
            _log.Log(LogLevel.Debug, "Exception occurred while connected:", exception)
            ' Protocol errors during the loop are mapped to Communication or Connection error
            ' states, and the close sequence is attempted.
            HandleProtocolException(exception)
            Return
        Catch exception As HostIsSwitchedOffByUserException
            _log.Log(LogLevel.Debug, "Exception occurred while connected:", exception)
            ' Each host-side shutdown exception maps to its own error state. StopWithState
            ' attempts the close sequence before setting that state.
            StopWithState(New HostIsSwitchedOffErrorState)
            Return
        Catch exception As HostIsEnteringSleepModeException
            _log.Log(LogLevel.Debug, "Exception occurred while connected:", exception)
            StopWithState(New SleepImminentErrorState)
            Return
        Catch exception As HostIsPoweringDownException
            _log.Log(LogLevel.Debug, "Exception occurred while connected:", exception)
            StopWithState(New HostIsPoweringDownErrorState)
            Return
        Finally
            UnregisterFromLoopSequenceEvents()
        End Try
    End Sub

    ''' <summary>
    ''' Registers 17 handlers. Each one must have a matching RemoveHandler with the same method in
    ''' UnregisterFromLoopSequenceEvents, otherwise it would be added again on the next Start and
    ''' fire twice.
    ''' </summary>
    Private Sub RegisterForLoopSequenceEvents()
        AddHandler _loopSequence.StateChanged, AddressOf OnLoopSequenceStateChangedEvent
        AddHandler _loopSequence.NewExposureStarted, AddressOf OnLoopSequenceNewExposureStartedEvent
        AddHandler _loopSequence.RealTimeValuesUpdated, AddressOf OnLoopSequenceRealTimeValuesUpdatedEvent
        AddHandler _loopSequence.FinishedMeasurement, AddressOf OnLoopSequenceFinishedMeasurementEvent
        AddHandler _loopSequence.SettingsChanged, AddressOf OnLoopSequenceSettingsChangedEvent
        AddHandler _loopSequence.FullResolutionWaveAvailable, AddressOf OnLoopSequenceFullResolutionWaveAvailableEvent
        AddHandler _loopSequence.FullResolutionWaveMissing, AddressOf OnLoopSequenceFullResolutionWaveMissingEvent
        AddHandler _loopSequence.FullResolutionWaveDownloadProgressChanged, AddressOf OnLoopSequenceFullResolutionWaveDownloadProgressChangedEvent
        AddHandler _loopSequence.BatteryDataChanged, AddressOf OnLoopSequenceBatteryDataChangedEvent
        AddHandler _loopSequence.PendingSleepTimeDataChanged, AddressOf OnLoopSequencePendingSleepTimeChangedEvent
        AddHandler _loopSequence.TriggerModeDataChanged, AddressOf OnLoopSequenceTriggerModeDataChangedEvent
        AddHandler _loopSequence.ZeroStabilizingCountdownDurationDataChanged, AddressOf OnZeroStabilizingCountdownDurationDataChangedEvent
        AddHandler _loopSequence.ReanalizingRawDataFinished, AddressOf OnReanalizingRawDataFinishedEvent
        AddHandler _loopSequence.FileTransferInitialized, AddressOf OnFileTransferInitialized
        AddHandler _loopSequence.FileTransferred, AddressOf OnFileTransferred
        AddHandler _loopSequence.FileTransferFinalized, AddressOf OnFileTransferFinalized
        AddHandler _loopSequence.FileTransferAborted, AddressOf OnFileTransferAborted
    End Sub

    ''' <summary>
    ''' Removes the same 17 handlers that RegisterForLoopSequenceEvents adds. The order differs,
    ''' which does not matter for RemoveHandler.
    ''' </summary>
    Private Sub UnregisterFromLoopSequenceEvents()
        RemoveHandler _loopSequence.FinishedMeasurement, AddressOf OnLoopSequenceFinishedMeasurementEvent
        RemoveHandler _loopSequence.RealTimeValuesUpdated, AddressOf OnLoopSequenceRealTimeValuesUpdatedEvent
        RemoveHandler _loopSequence.NewExposureStarted, AddressOf OnLoopSequenceNewExposureStartedEvent
        RemoveHandler _loopSequence.StateChanged, AddressOf OnLoopSequenceStateChangedEvent
        RemoveHandler _loopSequence.SettingsChanged, AddressOf OnLoopSequenceSettingsChangedEvent
        RemoveHandler _loopSequence.FullResolutionWaveAvailable, AddressOf OnLoopSequenceFullResolutionWaveAvailableEvent
        RemoveHandler _loopSequence.FullResolutionWaveMissing, AddressOf OnLoopSequenceFullResolutionWaveMissingEvent
        RemoveHandler _loopSequence.FullResolutionWaveDownloadProgressChanged, AddressOf OnLoopSequenceFullResolutionWaveDownloadProgressChangedEvent
        RemoveHandler _loopSequence.BatteryDataChanged, AddressOf OnLoopSequenceBatteryDataChangedEvent
        RemoveHandler _loopSequence.PendingSleepTimeDataChanged, AddressOf OnLoopSequencePendingSleepTimeChangedEvent
        RemoveHandler _loopSequence.TriggerModeDataChanged, AddressOf OnLoopSequenceTriggerModeDataChangedEvent
        RemoveHandler _loopSequence.ZeroStabilizingCountdownDurationDataChanged, AddressOf OnZeroStabilizingCountdownDurationDataChangedEvent
        RemoveHandler _loopSequence.ReanalizingRawDataFinished, AddressOf OnReanalizingRawDataFinishedEvent
        RemoveHandler _loopSequence.FileTransferInitialized, AddressOf OnFileTransferInitialized
        RemoveHandler _loopSequence.FileTransferred, AddressOf OnFileTransferred
        RemoveHandler _loopSequence.FileTransferFinalized, AddressOf OnFileTransferFinalized
        RemoveHandler _loopSequence.FileTransferAborted, AddressOf OnFileTransferAborted
    End Sub

    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")>
    Private Sub InvokeCloseConnectionSequence()
        ' False only when Stop found ReconnectingState. In that case the state becomes
        ' OfflineState, so the check below skips the close sequence entirely.
        If Not _stopRegularlyAfterCancel Then
            ' If sequence gets canceled, set state to offline
            _log.Log(LogLevel.Debug, "Assuming already Offline State...")
            State = New OfflineState
        End If

        ' An offline client has nothing to close, so the close sequence is not executed.
        If TypeOf State Is OfflineState Then
            ' Most likely a call to Stop during reconnect loop.
            _log.Log(LogLevel.Debug, $"Skipping Stop Sequence because of Offline State: {State}")
            Return
        End If

        ' Moves the state from Disconnecting to Offline around the close sequence. Any exception
        ' is logged and becomes DisconnectingFailedErrorState instead of leaving Start.
        Try
            State = New DisconnectingState
            _closeConnectionSequence.Execute()
            State = New OfflineState
        Catch e As Exception
            _log.Log(LogLevel.Debug, "Exception occurred while disconnecting:", e)
            State = New DisconnectingFailedErrorState
        End Try
    End Sub

    <Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")>
    Private Sub StopWithState(offlineState As YukonStateBase)
        Try
            _closeConnectionSequence.Execute()
        Catch exception As Exception
            _log.Log(LogLevel.Debug, "Exception during handling first exception:", exception)
        Finally
            State = offlineState
        End Try
    End Sub

    ''' <summary>
    ''' Lets the loop sequence drive the client state, for example into ReconnectingState, which
    ''' Stop checks. This assignment raises the client's own StateChanged.
    ''' </summary>
    Private Sub OnLoopSequenceStateChangedEvent(sender As Object, e As YukonStateChangedEventArgs)
        ' Redirecting the Loop State to Client sent state
        State = e.State
    End Sub

    Private Sub OnLoopSequenceNewExposureStartedEvent(sender As Object, e As YukonDataEventArgs)
        ' Re-raised with Me as the sender, so subscribers see the client and not the loop
        ' sequence. The same holds for the handlers down to OnReanalizingRawDataFinishedEvent.
        RaiseEvent NewExposureStarted(Me, e)
    End Sub

    Private Sub OnLoopSequenceRealTimeValuesUpdatedEvent(sender As Object, e As YukonDataEventArgs)
        RaiseEvent RealTimeValuesUpdated(Me, e)
    End Sub

    Private Sub OnLoopSequenceFinishedMeasurementEvent(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FinishedMeasurement(Me, e)
    End Sub

    Private Sub OnLoopSequenceSettingsChangedEvent(sender As Object, e As YukonSettingsChangedEventArgs)
        RaiseEvent SettingsChanged(Me, e)
    End Sub

    Private Sub OnLoopSequenceFullResolutionWaveAvailableEvent(sender As Object, e As FullResolutionWaveAvailableEventArgs)
        RaiseEvent FullResolutionWaveAvailable(Me, e)
    End Sub

    Private Sub OnLoopSequenceFullResolutionWaveMissingEvent(sender As Object, e As FullResolutionWaveMissingEventArgs)
        RaiseEvent FullResolutionWaveMissing(Me, e)
    End Sub

    Private Sub OnLoopSequenceFullResolutionWaveDownloadProgressChangedEvent(sender As Object, e As FullResolutionWaveDownloadProgressChangedEventArgs)
        RaiseEvent FullResolutionWaveDownloadProgressChanged(Me, e)
    End Sub

    Private Sub OnLoopSequenceBatteryDataChangedEvent(sender As Object, e As YukonDataEventArgs)
        RaiseEvent BatteryDataChanged(Me, e)
    End Sub

    Private Sub OnLoopSequencePendingSleepTimeChangedEvent(sender As Object, e As YukonDataEventArgs)
        RaiseEvent PendingSleepTimeDataChanged(Me, e)
    End Sub

    Private Sub OnLoopSequenceTriggerModeDataChangedEvent(sender As Object, e As YukonDataEventArgs)
        RaiseEvent TriggerModeDataChanged(Me, e)
    End Sub

    Private Sub OnZeroStabilizingCountdownDurationDataChangedEvent(sender As Object, e As YukonDataEventArgs)
        RaiseEvent ZeroStabilizingCountdownDurationDataChanged(Me, e)
    End Sub

    Private Sub OnReanalizingRawDataFinishedEvent(sender As Object, e As YukonDataEventArgs)
        RaiseEvent ReanalizingRawDataFinished(Me, e)
    End Sub

    Private Sub OnFileTransferInitialized(sender As Object, e As YukonDataEventArgs)
        ' Unlike the handlers above, the four file-transfer handlers pass the original sender
        ' through unchanged.
        RaiseEvent FileTransferInitialized(sender, e)
    End Sub

    Private Sub OnFileTransferred(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FileTransferred(sender, e)
    End Sub

    Private Sub OnFileTransferFinalized(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FileTransferFinalized(sender, e)
    End Sub

    Private Sub OnFileTransferAborted(sender As Object, e As YukonDataEventArgs)
        RaiseEvent FileTransferAborted(sender, e)
    End Sub

    ''' <summary>
    ''' Maps the socket error code to a specific state: ConnectionRefused, TimedOut and
    ''' ConnectionAborted each have their own state, and any other code, such as HostUnreachable,
    ''' becomes ConnectionErrorState.
    ''' </summary>
    Private Sub HandleSocketException(ex As WrappedSocketException)
        If ex.ErrorCode = SocketError.ConnectionRefused Then ' Connection refused
            State = New ConnectionRefusedErrorState
        ElseIf ex.ErrorCode = SocketError.TimedOut Then ' Connection timed out
            State = New ConnectionTimedOutErrorState
        ElseIf ex.ErrorCode = SocketError.ConnectionAborted Then ' Connection aborted
            State = New ConnectionAbortedErrorState
        Else
            State = New ConnectionErrorState
        End If
    End Sub


    Private Sub HandleIoException(ex As IOException)
        ' Uses the socket mapping only when the inner exception is a WrappedSocketException. For
        ' example, an IOException wrapping a refused connection ends in
        ' ConnectionRefusedErrorState, while an IOException with no inner exception ends in
        ' ConnectionErrorState.
        If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is WrappedSocketException Then
            HandleSocketException(TryCast(ex.InnerException, WrappedSocketException))
        Else
            State = New ConnectionErrorState
        End If
    End Sub

    <Diagnostics.CodeAnalysis.SuppressMessage("Design", "CA1031:Do not catch general exception types", Justification:="<Pending>")>
    Private Sub HandleProtocolException(protocolException As MeasurementProtocolException)
        ' The error state is chosen before closing, so a failure in the close sequence cannot
        ' change which state is reported.
        Dim errorState = MapProtocolExceptionToErrorState(protocolException)

        Try
            _closeConnectionSequence.Execute()
        Catch exception As Exception
            _log.Log(LogLevel.Debug, "Exception during handling first exception:", exception)
        Finally
            ' Set in Finally, so the mapped state is applied even when the close sequence throws.
            State = errorState
        End Try
    End Sub

    ''' <summary>
    ''' Uses TypeOf, so subclasses also match. The four listed packet and reply exception types
    ''' become CommunicationErrorState, and every other MeasurementProtocolException keeps the
    ''' ConnectionErrorState default.
    ''' </summary>
    Private Shared Function MapProtocolExceptionToErrorState(ex As MeasurementProtocolException) As YukonStateBase
        Dim [error] As YukonStateBase = New ConnectionErrorState
        If TypeOf ex Is CommandErrorInReplyException Then
            [error] = New CommunicationErrorState
        ElseIf TypeOf ex Is PacketProtocolException Then
            [error] = New CommunicationErrorState
        ElseIf TypeOf ex Is PacketSizeOutOfRangeException Then
            [error] = New CommunicationErrorState
        ElseIf TypeOf ex Is PacketSizeParseException Then
            [error] = New CommunicationErrorState
        End If
        Return [error]
    End Function

    ''' <summary>
    '''     Stops the execution of the YukonClient after the issued command to the digitizer is executed together with waiting for
    '''     the reply
    ''' </summary>
    Public Sub [Stop]() Implements IAmAYukonClient.Stop
        ' Stop does not run the close sequence itself. It records how the run should end and
        ' cancels the loop, and the close step in Start acts on that record.
        _log.Log(LogLevel.Info, "Enter")

        ' Update State
        If TypeOf State Is OfflineState Then
            ' Returns without changing the state or cancelling anything, so calling Stop on an
            ' offline client only logs a warning.
            _log.Warn("Already offline")
            Return
        ElseIf TypeOf State Is ReconnectingState Then
            ' Stop is called during reconnect 
            ' Do not stop regularly after cancel but with reconnect state
            _stopRegularlyAfterCancel = False
        Else
            ' Any state other than Offline or Reconnecting, for example Online, leads to the
            ' normal close sequence once the loop returns.
            _stopRegularlyAfterCancel = True
        End If
        ' Reported before the cancel, so subscribers learn of the stop right away. The loop
        ' sequence may still report other states through its StateChanged event while it winds
        ' down.
        State = New DisconnectingState

        ' Cancel sequence: Execute will cancel during a command invocation
        ' This will result in either CancelException or MeasurementProtocolException.
        ' They are treated in Execute and Start
        ' In case of Loop sequence, it will proceed to the Stop sequence
        _loopSequence.Cancel()
    End Sub

    ''' <summary>
    '''     Sets the settings of the digitizer to the defined one using the command SetVariable
    ''' </summary>
    ''' <param name="settings">Settings containing at the moment only the sleeping time for the digitizer</param>
    Public Sub SetSettings(settings As YukonDataDictionary) Implements IAmAYukonClient.SetSettings
        ' Rejected with CommandNotAllowedException when the current state does not allow it.
        ' Otherwise the settings go to the loop sequence unchanged.
        If YukonInteractionStateMap.IsNotAllowed(State, "SetSettings") Then
            Throw New CommandNotAllowedException("SetSettings", State.GetType.Name)
        End If

        _loopSequence.SetSettings(settings)
    End Sub

    ''' <summary>
    '''     Gets the settings of the digitizer using the command GetAllVariables
    ''' </summary>
    Public Sub GetSettings() Implements IAmAYukonClient.GetSettings
        ' Only triggers the read in the loop sequence. The results reach callers through the
        ' SettingsChanged event, not as a return value.
        If YukonInteractionStateMap.IsNotAllowed(State, "GetSettings") Then
            Throw New CommandNotAllowedException("GetSettings", State.GetType.Name)
        End If

        _loopSequence.GetSettings()
    End Sub

    ''' <summary>
    ''' Unlike SetSettings and the recording commands, this method and the ones down to
    ''' CancelPendingSleep have no state check, so they reach the loop sequence in any client state,
    ''' including Offline.
    ''' </summary>
    Public Sub SkipZeroStabilizing() Implements IAmAYukonClient.SkipZeroStabilizing
        _loopSequence.SkipZeroStabilizing()
    End Sub

    Public Sub DownloadWave(measurementId As Integer) Implements IAmAYukonClient.DownloadWave
        ' The id goes to the loop sequence as given. Progress and the outcome come back through
        ' the FullResolutionWave events.
        _loopSequence.DownloadWave(measurementId)
    End Sub

    Public Sub CancelWaveDownload() Implements IAmAYukonClient.CancelWaveDownload
        _loopSequence.CancelWaveDownload()
    End Sub

    Public Sub CancelPendingSleep() Implements IAmAYukonClient.CancelPendingSleep
        _loopSequence.CancelPendingSleep()
    End Sub

    Public Sub StartManualRecording() Implements IAmAYukonClient.StartManualRecording
        ' Manual recording start and stop each have their own entry in YukonInteractionStateMap,
        ' checked by name before forwarding.
        If YukonInteractionStateMap.IsNotAllowed(State, "StartManualRecording") Then
            Throw New CommandNotAllowedException("StartManualRecording", State.GetType.Name)
        End If

        _loopSequence.StartManualRecording()
    End Sub

    Public Sub StopManualRecording() Implements IAmAYukonClient.StopManualRecording
        If YukonInteractionStateMap.IsNotAllowed(State, "StopManualRecording") Then
            Throw New CommandNotAllowedException("StopManualRecording", State.GetType.Name)
        End If

        _loopSequence.StopManualRecording()
    End Sub

    Public Sub StartRecording() Implements IAmAYukonClient.StartRecording
        ' Checked under the name StartRecording, which is a separate entry from
        ' StartManualRecording.
        If YukonInteractionStateMap.IsNotAllowed(State, "StartRecording") Then
            Throw New CommandNotAllowedException("StartRecording", State.GetType.Name)
        End If

        _loopSequence.StartRecording()
    End Sub

    Public Sub StopRecording() Implements IAmAYukonClient.StopRecording
        ' Like the other gated commands, this throws before anything reaches the loop sequence
        ' when the state forbids it.
        If YukonInteractionStateMap.IsNotAllowed(State, "StopRecording") Then
            Throw New CommandNotAllowedException("StopRecording", State.GetType.Name)
        End If

        _loopSequence.StopRecording()
    End Sub

    Public Sub ReanalizeRawData(settings As YukonDataDictionary) Implements IAmAYukonClient.ReanalizeRawData
        ' Passed on without a state check. Completion is reported through
        ' ReanalizingRawDataFinished.
        _loopSequence.ReanalizeRawData(settings)
    End Sub

    Public Sub UpdateMeasurementProfileLibrary() Implements IAmAYukonClient.UpdateMeasurementProfileLibrary
        ' Forwarded without a state check and without a dedicated completion event in this class.
        _loopSequence.UpdateMeasurementProfileLibrary()
    End Sub

    Public Sub InitializeFileTransfer(parameters As YukonDataDictionary) Implements IAmAYukonClient.InitializeFileTransfer
        ' The four file-transfer calls are forwarded without state checks. Their results come back
        ' through the matching FileTransfer events, which keep the loop's sender.
        _loopSequence.InitializeFileTransfer(parameters)
    End Sub

    Public Sub TransferFile(parameters As YukonDataDictionary) Implements IAmAYukonClient.TransferFile
        _loopSequence.TransferFile(parameters)
    End Sub

    Public Sub FinalizeFileTransfer(parameters As YukonDataDictionary) Implements IAmAYukonClient.FinalizeFileTransfer
        _loopSequence.FinalizeFileTransfer(parameters)
    End Sub

    Public Sub AbortFileTransfer() Implements IAmAYukonClient.AbortFileTransfer
        ' Takes no parameters, unlike the other file-transfer calls. FileTransferAborted reports
        ' the outcome.
        _loopSequence.AbortFileTransfer()
    End Sub
End Class
