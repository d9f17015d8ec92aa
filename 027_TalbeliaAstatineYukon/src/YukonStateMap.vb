' Translates the runtime type of a client state object into a YukonState code, which
' YukonStateChecker can then classify. The table is one shared dictionary, built on the first read
' of Default and returned as the same instance afterwards. Several state classes collapse onto one
' code, so the mapping cannot be reversed uniquely. Lookup is by exact Type, so the key must be
' the state object's own type. A type absent from the table, including a subclass of a listed
' type, has no entry.
Imports Talbelia.Yukon.YukonClient.Contracts

''' <summary>
''' Has only shared members; the private constructor at the end keeps it from being instantiated.
''' </summary>
Public NotInheritable Class YukonStateMap
    ''' <summary>
    ''' Stays Nothing until the first read of Default and then holds the only table.
    ''' </summary>
    Private Shared _default As Dictionary(Of Type, YukonState)
    ''' <summary>
    ''' Returns the live dictionary, not a copy, so an Add or Remove by any caller changes the
    ''' mapping for all later lookups. The indexer throws KeyNotFoundException for an unlisted type,
    ''' while TryGetValue returns False.
    ''' </summary>
    Public Shared ReadOnly Property [Default] As Dictionary(Of Type, YukonState)
        Get
            ' Builds the table on the first get only; later reads go straight to the return.
            If _default Is Nothing Then
                ' The From initializer calls Add for each pair, so a type listed twice would throw
                ' ArgumentException on this first access. Several types share a code: OnlineState
                ' and IdleState both give Connected, ReadyForExternalTriggerState gives Ready and
                ' FreeRunMeasuringState gives Measuring. ConnectionTimedOutErrorState and
                ' WifiConnectionNoDeviceFoundErrorState both give ErrorT3NotFound.
                ' DigitizerErrorAgdmNotAvailable gives ErrorDigitizerNotConnected, and
                ' DigitizerErrorStopCommandFailed gives ErrorDigitizerSamplingFailed. Example:
                ' OnlineState maps to Connected, which YukonStateChecker reports as online and
                ' idle.
                _default = New Dictionary(Of Type, YukonState) From {
                    {GetType(OfflineState), YukonState.Offline},
                    {GetType(RawReplayFinishedState), YukonState.RawReplayFinished},
                    {GetType(ProfileMeasurementCountReachedState), YukonState.ProfileMeasurementCountReached},
                    {GetType(ConnectingState), YukonState.Connecting},
                    {GetType(OnlineState), YukonState.Connected},
                    {GetType(DisconnectingState), YukonState.Disconnecting},
                    {GetType(ReconnectingState), YukonState.Reconnecting},
                    {GetType(IdleState), YukonState.Connected},
                    {GetType(ReadingCalibrationState), YukonState.ReadingCalibration},
                    {GetType(ZeroInitializingState), YukonState.ZeroInitializing},
                    {GetType(ZeroStabilizingState), YukonState.ZeroStabilizing},
                    {GetType(ReadyState), YukonState.Ready},
                    {GetType(ReadyForExternalTriggerState), YukonState.Ready},
                    {GetType(MeasuringState), YukonState.Measuring},
                    {GetType(FreeRunMeasuringState), YukonState.Measuring},
                    {GetType(RetrievingResultsState), YukonState.RetrievingResults},
                    {GetType(ApplyingSettingsState), YukonState.ApplyingSettings},
                    {GetType(DownloadingWaveState), YukonState.DownloadingWave},
                    {GetType(SleepPendingState), YukonState.SleepPending},
                    {GetType(StoppingState), YukonState.Stopping},
                    {GetType(ConnectionErrorState), YukonState.Error},
                    {GetType(ConnectionRefusedErrorState), YukonState.ErrorHostNotFound},
                    {GetType(ConnectionTimedOutErrorState), YukonState.ErrorT3NotFound},
                    {GetType(WifiConnectionErrorState), YukonState.ErrorWifiConnectingFailed},
                    {GetType(WifiConnectionNoDeviceFoundErrorState), YukonState.ErrorT3NotFound},
                    {GetType(ConnectionAbortedErrorState), YukonState.ErrorConnectionAborted},
                    {GetType(DisconnectingFailedErrorState), YukonState.ErrorDisconnectingFailed},
                    {GetType(CommunicationErrorState), YukonState.ErrorCommunicationError},
                    {GetType(DownloadingWaveFailedErrorState), YukonState.ErrorDownloadingWaveFailed},
                    {GetType(ApplyingSettingsFailedErrorState), YukonState.ErrorApplyingSettingsFailed},
                    {GetType(SleepImminentErrorState), YukonState.ErrorT3IsEnteringSleepMode},
                    {GetType(HostIsPoweringDownErrorState), YukonState.ErrorT3IsPoweringDown},
                    {GetType(HostIsSwitchedOffErrorState), YukonState.ErrorT3IsSwitchedOff},
                    {GetType(HostNotIdleOnConnectErrorState), YukonState.ErrorHostNotIdleOnConnect},
                    {GetType(DigitizerErrorState), YukonState.ErrorDigitizerGeneral},
                    {GetType(DigitizerErrorNotConnected), YukonState.ErrorDigitizerNotConnected},
                    {GetType(DigitizerErrorReadingCalibrationsFailed), YukonState.ErrorDigitizerReadingCalibrationsFailed},
                    {GetType(DigitizerErrorCalibrationMissing), YukonState.ErrorDigitizerCalibrationMissing},
                    {GetType(DigitizerErrorNoSensorsConnected), YukonState.ErrorDigitizerNoSensorsConnected},
                    {GetType(DigitizerErrorSamplingFailed), YukonState.ErrorDigitizerSamplingFailed},
                    {GetType(DigitizerErrorDataLoss), YukonState.ErrorDigitizerDataLoss},
                    {GetType(DigitizerErrorZeroOutOfRange), YukonState.ErrorDigitizerZeroOutOfRange},
                    {GetType(DigitizerErrorConnectionLost), YukonState.ErrorDigitizerConnectionLost},
                    {GetType(DigitizerErrorNoValidTriggerSensor), YukonState.ErrorDigitizerNoValidTriggerSensor},
                    {GetType(DigitizerErrorMaxDurationExceeded), YukonState.ErrorDigitizerMaxDurationExceeded},
                    {GetType(DigitizerErrorDllLoadingFailed), YukonState.ErrorDllLoadingFailed},
                    {GetType(DigitizerErrorFtdiDriverFailure), YukonState.ErrorFtdiDriverFailure},
                    {GetType(DigitizerErrorAgdmNotAvailable), YukonState.ErrorDigitizerNotConnected},
                    {GetType(DigitizerErrorSensorChecksumInvalid), YukonState.ErrorSensorChecksumInvalid},
                    {GetType(DigitizerErrorAgdmUsbVoltageInsufficient), YukonState.ErrorAgdmUsbVoltageInsufficient},
                    {GetType(DigitizerErrorChamberBiasOutOfRange), YukonState.ErrorChamberBiasOutOfRange},
                    {GetType(DigitizerErrorRawDataFileFailure), YukonState.ErrorRawDataFileFailure},
                    {GetType(DigitizerErrorStopCommandFailed), YukonState.ErrorDigitizerSamplingFailed},
                    {GetType(DigitizerErrorSamplesLost), YukonState.ErrorSamplesLost},
                    {GetType(DigitizerErrorUsbOutOfSync), YukonState.ErrorUsbOutOfSync},
                    {GetType(DigitizerErrorConverterOverload), YukonState.ErrorConverterOverload},
                    {GetType(DigitizerErrorAnalyzeFailed), YukonState.ErrorAnalyzeFailed},
                    {GetType(DigitizerErrorMaBatteryFailure), YukonState.ErrorMaBatteryFailure},
                    {GetType(DigitizerErrorSensorMissing), YukonState.ErrorSensorMissing},
                    {GetType(DigitizerErrorCloseUsbFailed), YukonState.ErrorCloseUsbFailed},
                    {GetType(DigitizerErrorConnectedAgmsNotSupported), YukonState.ErrorLegacyAgmsNotSupported},
                    {GetType(ProfileErrorLoadingFailed), YukonState.ErrorProfileLoadingFailed},
                    {GetType(ProfileErrorProfileInvalid), YukonState.ErrorProfileInvalid},
                    {GetType(ReanalizingRawDataState), YukonState.ReanalizingRawData},
                    {GetType(DigitizerErrorOriginalAgmsRequired), YukonState.ErrorOriginalAgmsRequired},
                    {GetType(FileTransferFailedErrorState), YukonState.ErrorFileTransferFailed}
                    }
            End If

            ' Example: GetType(ConnectionRefusedErrorState) yields ErrorHostNotFound, which
            ' YukonStateChecker counts as an error but neither online nor idle.
            Return _default
        End Get
    End Property

    ''' <summary>
    ''' Private so that no instance is created; all use goes through the shared Default property.
    ''' </summary>
    Private Sub New()
    End Sub
End Class
