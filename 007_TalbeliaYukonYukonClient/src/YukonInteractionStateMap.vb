' Answers whether a named client action is forbidden in a given Yukon state, using a lazily built
' table that maps each state type to the action names it permits. Both IsNotAllowed overloads and
' Contains build the table on first use through InitializeDefault, and the instance overload
' resolves the state's runtime type and delegates to the Type overload. Lookups are by exact type,
' so callers can use Contains to check a type before asking IsNotAllowed, which throws for
' unlisted types. The table is an allow list: any action not listed, including one with a typo or
' different casing, counts as not allowed.
Imports System.Diagnostics.CodeAnalysis
Imports Talbelia.Yukon.YukonClient.Contracts

Public NotInheritable Class YukonInteractionStateMap

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Maps a state type to the action names allowed in it. It stays Nothing until the first call
    ''' that needs it triggers InitializeDefault, and it is never handed out of the class.
    ''' </summary>
    Private Shared _default As Dictionary(Of Type, List(Of String))

    ''' <summary>
    ''' This overload takes a state instance, and a Nothing state throws ArgumentNullException
    ''' before any lookup.
    ''' </summary>
    Public Shared Function IsNotAllowed(state As YukonStateBase, actionName As String) As Boolean

        If state Is Nothing Then Throw New ArgumentNullException(NameOf(state))


        ' GetType gives the runtime type, so a subclass of a listed state is looked up under its
        ' own type and is not found unless it has its own entry.
        Dim stateType As Type = state.GetType()

        Return IsNotAllowed(stateType, actionName)
    End Function

    ''' <summary>
    ''' Returns True when actionName is missing from the allow list of stateType. For example,
    ''' ReadyForExternalTriggerState with "StartManualRecording" finds the name, so Contains is True
    ''' and the result is False, while OfflineState with "GetSettings" is not found, so the result
    ''' is True.
    ''' </summary>
    Public Shared Function IsNotAllowed(stateType As Type, actionName As String) As Boolean

        If stateType Is Nothing Then Throw New ArgumentNullException(NameOf(stateType))


        ' This check runs on every call, and after the first successful build the table is reused.
        If _default Is Nothing Then
            InitializeDefault()
        End If

        ' An unlisted type is treated as an error rather than a denial, and the
        ' ArgumentException's parameter name is set to the type's name.
        If Not _default.ContainsKey(stateType) Then Throw New ArgumentException("Unknown YukonState.", stateType.Name)

        ' List.Contains compares strings with default, case-sensitive equality, and a Nothing
        ' actionName matches no entry, so it yields True. States with an empty list deny every
        ' action.
        Return Not _default(stateType).Contains(actionName)
    End Function

    ''' <summary>
    ''' Reports whether a state type has an entry without throwing for unknown types, though a
    ''' Nothing type still throws ArgumentNullException.
    ''' </summary>
    Public Shared Function Contains(state As Type) As Boolean

        If state Is Nothing Then Throw New ArgumentNullException(NameOf(state))


        If _default Is Nothing Then
            InitializeDefault()
        End If

        Return _default.ContainsKey(state)
    End Function

    ''' <summary>
    ''' The attribute suppresses the code-analysis warning raised because this method references
    ''' many state types.
    ''' </summary>
    <SuppressMessage("Microsoft.Maintainability", "CA1506:AvoidExcessiveClassCoupling")>
    Private Shared Sub InitializeDefault()

        ' Entries go into a local map that is assigned to _default only at the end, so if an Add
        ' throws, _default stays Nothing and the next call rebuilds the table.
        Dim defaultMap = New Dictionary(Of Type, List(Of String))
        ' Dictionary.Add throws on a duplicate key, so each state type may appear only once. A new
        ' state needs its own line here, or IsNotAllowed will throw for it.
        defaultMap.Add(GetType(OfflineState), {"Start", "StopRecording"}.ToList())
        ' An empty list means the state allows no action at all, so IsNotAllowed returns True for
        ' every name.
        defaultMap.Add(GetType(ConnectionBusyState), New List(Of String)())
        defaultMap.Add(GetType(ConnectingState), New List(Of String)())
        defaultMap.Add(GetType(DisconnectingState), New List(Of String)())
        defaultMap.Add(GetType(ReconnectingState), New List(Of String)())
        ' Connection-level error states allow only "Start", which is the OfflineState list without
        ' "StopRecording".
        defaultMap.Add(GetType(ConnectionErrorState), {"Start"}.ToList())
        defaultMap.Add(GetType(ConnectionRefusedErrorState), {"Start"}.ToList())
        defaultMap.Add(GetType(ConnectionTimedOutErrorState), {"Start"}.ToList())
        defaultMap.Add(GetType(ConnectionAbortedErrorState), {"Start"}.ToList())
        defaultMap.Add(GetType(HostNotIdleOnConnectErrorState), {"Start"}.ToList())
        defaultMap.Add(GetType(DisconnectingFailedErrorState), {"Start"}.ToList())
        defaultMap.Add(GetType(CommunicationErrorState), {"Start"}.ToList())
        defaultMap.Add(GetType(HostIsPoweringDownErrorState), {"Start"}.ToList())
        defaultMap.Add(GetType(SleepImminentErrorState), {"Start"}.ToList())
        defaultMap.Add(GetType(HostIsSwitchedOffErrorState), {"Start"}.ToList())
        ' These states allow GetSettings, SetSettings, StartRecording and StopRecording, and many
        ' later error states reuse this same four-name set.
        defaultMap.Add(GetType(OnlineState), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(IdleState), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(ReadingCalibrationState), New List(Of String)())
        defaultMap.Add(GetType(ZeroInitializingState), {"GetSettings", "SetSettings", "StopRecording"}.ToList())
        defaultMap.Add(GetType(ZeroStabilizingState), {"GetSettings", "SetSettings", "StopRecording"}.ToList())
        defaultMap.Add(GetType(ReadyState), {"GetSettings", "SetSettings", "StopRecording"}.ToList())
        ' Only this state allows "StartManualRecording", and only FreeRunMeasuringState allows
        ' "StopManualRecording".
        defaultMap.Add(GetType(ReadyForExternalTriggerState), {"GetSettings", "SetSettings", "StopRecording", "StartManualRecording"}.ToList())
        defaultMap.Add(GetType(MeasuringState), {"GetSettings", "SetSettings", "StopRecording"}.ToList())
        defaultMap.Add(GetType(FreeRunMeasuringState), {"GetSettings", "SetSettings", "StopManualRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(StoppingState), New List(Of String)())
        defaultMap.Add(GetType(RetrievingResultsState), {"GetSettings", "SetSettings"}.ToList())
        ' ApplyingSettingsState allows SetSettings and StartRecording but not GetSettings, unlike
        ' every other state here that allows SetSettings.
        defaultMap.Add(GetType(ApplyingSettingsState), {"StopRecording", "SetSettings", "StartRecording"}.ToList())
        defaultMap.Add(GetType(DownloadingWaveState), New List(Of String)())
        defaultMap.Add(GetType(ReanalizingRawDataState), New List(Of String)())
        ' SysStateMap maps "SleepPending", "SleepImminent" and "PoweringDown" to
        ' SleepPendingState, SleepImminentErrorState and HostIsPoweringDownErrorState, and all
        ' three types have entries in this table, so states produced there pass the lookup.
        defaultMap.Add(GetType(SleepPendingState), {"GetSettings", "SetSettings", "StopRecording"}.ToList())
        defaultMap.Add(GetType(RawReplayFinishedState), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(ProfileMeasurementCountReachedState), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(ApplyingSettingsFailedErrorState), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DownloadingWaveFailedErrorState), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorState), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorNotConnected), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorReadingCalibrationsFailed), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorCalibrationMissing), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorNoSensorsConnected), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorSamplingFailed), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorExposureTooSoon), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorDataLoss), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorZeroOutOfRange), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorConnectionLost), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorNoValidTriggerSensor), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorMaxDurationExceeded), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorSpecifiedAgdmNotConnected), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorConnectedAgmsNotSupported), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorConnectedICNotSupported), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorConnectedDDNotSupported), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorConnectedMASensorNotSupported), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorConnectedAuxSensorNotSupported), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorConnectedLightSensorNotSupported), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorMeasurementStorageFull), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorConnectedLightSensorNotExclusiveSensor), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorDllLoadingFailed), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorFtdiDriverFailure), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorAgdmNotAvailable), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorSensorChecksumInvalid), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorAgdmUsbVoltageInsufficient), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorChamberBiasOutOfRange), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorRawDataFileFailure), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorStopCommandFailed), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorSamplesLost), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorUsbOutOfSync), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorConverterOverload), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorAnalyzeFailed), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorMaBatteryFailure), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorSensorMissing), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorCloseUsbFailed), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(ProfileErrorLoadingFailed), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(ProfileErrorProfileInvalid), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        defaultMap.Add(GetType(DigitizerErrorOriginalAgmsRequired), {"GetSettings", "SetSettings", "StartRecording", "StopRecording"}.ToList())
        ' Unlike the digitizer and profile error states above it, FileTransferFailedErrorState
        ' allows no action.
        defaultMap.Add(GetType(FileTransferFailedErrorState), New List(Of String)())


        _default = defaultMap

    End Sub

End Class
