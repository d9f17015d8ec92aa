' Decides whether a named action is forbidden in a given client state. It looks up a table that
' maps each concrete state type to the action names that state permits, and builds that table on
' the first call. The lookup uses the runtime type of the state object, so a type that is missing
' from the table is rejected even if one of its base types is listed. Offline and error states
' permit only "Start". Ready, zeroing, measuring and result-retrieval states permit "SetSettings",
' with "StartRecording" added for the external-trigger state and "StopRecording" for free-run
' measuring. Connection transitions, calibration reading, settings application and wave download
' permit nothing.
Imports System.Diagnostics.CodeAnalysis
Imports Talbelia.Klondike.KlondikeClient.Contracts

''' <summary>
''' The class has only shared members and cannot be instantiated or inherited.
''' </summary>
Public NotInheritable Class KlondikeInteractionStateMap

    ''' <summary>
    ''' Maps a concrete state type to the action names that are allowed in it. This stays Nothing
    ''' until the first IsNotAllowed call fills it.
    ''' </summary>
    Private Shared _default As Dictionary(Of Type, List(Of String))

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns True when actionName is not in the allowed list for the state's type. For example,
    ''' ReadyState with "StartRecording" gives True, and ReadyForExternalTriggerState with
    ''' "StartRecording" gives False. A null actionName also yields True, because no list contains
    ''' Nothing.
    ''' </summary>
    Public Shared Function IsNotAllowed(state As KlondikeStateBase, actionName As String) As Boolean
        If state Is Nothing Then
            Throw New ArgumentNullException("state")
        End If

        ' The table is built lazily here and then reused for every later call.
        If _default Is Nothing Then
            InitializeDefault()
        End If

        ' The key is the exact runtime type, so a subclass of a listed state needs its own entry
        ' or this throws.
        If Not _default.ContainsKey(state.GetType()) Then
            Throw New ArgumentException("Unknown KlondikeState.", "state")
        End If

        ' List.Contains compares strings exactly, so "start" does not match "Start".
        Return Not _default(state.GetType()).Contains(actionName)
    End Function

    ''' <summary>
    ''' The attribute silences the class-coupling warning caused by referencing every state type in
    ''' one initializer.
    ''' </summary>
    <SuppressMessage("Microsoft.Maintainability", "CA1506:AvoidExcessiveClassCoupling")>
    Private Shared Sub InitializeDefault()
        ' The collection initializer adds each entry with Dictionary.Add, so listing the same type
        ' twice throws when the table is first built. An empty list means every action is reported
        ' as not allowed in that state.
        _default = New Dictionary(Of Type, List(Of String))() From
            {
                {GetType(OfflineState), New List(Of String) From {"Start"}},
                {GetType(OfflineAfterRawReplayFinishedState), New List(Of String) From {"Start"}},
                {GetType(OfflineAfterProfileMeasurementCountReachedState), New List(Of String) From {"Start"}},
                {GetType(ConnectedState), New List(Of String)()},
                {GetType(ConnectingState), New List(Of String)()},
                {GetType(DisconnectingState), New List(Of String)()},
                {GetType(ReconnectingState), New List(Of String)()},
                {GetType(ZeroInitializingState), New List(Of String) From {"SetSettings"}},
                {GetType(ZeroStabilizingState), New List(Of String) From {"SetSettings"}},
                {GetType(SleepPendingState), New List(Of String) From {"SetSettings"}},
                {GetType(ReadyState), New List(Of String) From {"SetSettings"}},
                {GetType(ReadyForExternalTriggerState), New List(Of String) From {"SetSettings",
                                                                                  "StartRecording"}},
                {GetType(MeasuringState), New List(Of String) From {"SetSettings"}},
                {GetType(FreeRunMeasuringState), New List(Of String) From {"SetSettings",
                                                                           "StopRecording"}},
                {GetType(RetrievingResultsState), New List(Of String) From {"SetSettings"}},
                {GetType(ReadingCalibrationState), New List(Of String)()},
                {GetType(ApplyingSettingsState), New List(Of String)()},
                {GetType(DownloadingWaveState), New List(Of String)()},
                {GetType(ConnectionErrorState), New List(Of String) From {"Start"}},
                {GetType(HostNotFoundErrorState), New List(Of String) From {"Start"}},
                {GetType(NuggetNotFoundErrorState), New List(Of String) From {"Start"}},
                {GetType(ConnectionAbortedState), New List(Of String) From {"Start"}},
                {GetType(DisconnectingFailedState), New List(Of String) From {"Start"}},
                {GetType(CommunicationErrorState), New List(Of String) From {"Start"}},
                {GetType(ApplyingSettingsFailedState), New List(Of String) From {"Start"}},
                {GetType(NuggetIsPoweringDownState), New List(Of String) From {"Start"}},
                {GetType(SleepImminentState), New List(Of String) From {"Start"}},
                {GetType(DownloadingWaveFailedState), New List(Of String) From {"Start"}},
                {GetType(NuggetIsSwitchedOffState), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorState), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorNotConnected), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorReadingCalibrationsFailed), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorCalibrationMissing), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorNoSensorsConnected), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorSamplingFailed), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorExposureTooSoon), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorDataLoss), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorZeroOutOfRange), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorConnectionLost), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorNoValidTriggerSensor), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorMaxDurationExceeded), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorSpecifiedAgdmNotConnected), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorConnectedAgmsNotSupported), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorConnectedICNotSupported), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorConnectedDDNotSupported), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorConnectedMASensorNotSupported), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorConnectedLightSensorNotSupported), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorMeasurementStorageFull), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorConnectedLightSensorNotExclusiveSensor), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorConnectedAuxSensorNotSupported), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorDllLoadingFailed), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorFtdiDriverFailure), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorAgdmNotAvailable), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorSensorChecksumInvalid), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorAgdmUsbVoltageInsufficient), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorChamberBiasOutOfRange), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorRawDataFileFailure), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorStopCommandFailed), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorSamplesLost), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorUsbOutOfSync), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorConverterOverload), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorAnalyzeFailed), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorMaBatteryFailure), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorSensorMissing), New List(Of String) From {"Start"}},
                {GetType(DigitizerErrorCloseUsbFailed), New List(Of String) From {"Start"}},
                {GetType(ProfileErrorLoadingFailed), New List(Of String) From {"Start"}},
                {GetType(ProfileErrorProfileInvalid), New List(Of String) From {"Start"}}
            }
    End Sub
End Class
