' Translates the state names reported by the digitizer into client state objects through one
' shared, lazily built lookup table. The first read of Default fills the table, and every later
' read returns that same dictionary. A caller looks up a name and gets a YukonStateBase instance
' whose type decides how the client behaves. Several names share a state type: Undefined, Init,
' Wait and Command all map to ReadingCalibrationState, but each entry holds its own instance.
Imports Talbelia.Yukon.YukonClient.Contracts

''' <summary>
''' Holds only shared members, and the private constructor below keeps it from being instantiated.
''' </summary>
Public NotInheritable Class DigitizerStateMap

    ''' <summary>
    ''' Backing store for Default; it stays Nothing until the property is first read, and the shown
    ''' code never resets it afterward.
    ''' </summary>
    Private Shared _default As Dictionary(Of String, YukonStateBase)

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Keys use the default string comparer, so lookups are case sensitive. The indexer throws
    ''' KeyNotFoundException for a name not in the table, so use TryGetValue when a digitizer might
    ''' report an unlisted name.
    ''' </summary>
    Public Shared ReadOnly Property [Default] As Dictionary(Of String, YukonStateBase)

        Get

            ' The table is built only on first access, and each state object is created at that
            ' point.
            If _default Is Nothing Then
                ' Names are grouped by outcome rather than one type each: ExcessiveGapsError,
                ' LoopTimeOutError and LoopSyncError all become DigitizerErrorDataLoss, and Error,
                ' UndefinedError and RuntimeError all become DigitizerErrorState. Offline maps to
                ' IdleState. A new digitizer state needs a row here, because a name missing from
                ' the table has no state.
                _default = New Dictionary(Of String, YukonStateBase) From {
                    {"Undefined", New ReadingCalibrationState()},
                    {"Offline", New IdleState()},
                    {"OfflineAfterRawReplayFinished", New RawReplayFinishedState()},
                    {"OfflineAfterProfileMeasurementCountReached", New ProfileMeasurementCountReachedState()},
                    {"Init", New ReadingCalibrationState()},
                    {"Wait", New ReadingCalibrationState()},
                    {"Command", New ReadingCalibrationState()},
                    {"ZeroInit", New ZeroInitializingState()},
                    {"ZeroRefine", New ReadyState()},
                    {"ReadyForExternalTrigger", New ReadyForExternalTriggerState()},
                    {"ZeroStabilize", New ZeroStabilizingState()},
                    {"RadiationMeasurement", New MeasuringState()},
                    {"FreeRunMeasuring", New FreeRunMeasuringState()},
                    {"Stopping", New StoppingState()},
                    {"Error", New DigitizerErrorState()},
                    {"UndefinedError", New DigitizerErrorState()},
                    {"InitCommunicationError", New DigitizerErrorNotConnected()},
                    {"NoDigitizerError", New DigitizerErrorNotConnected()},
                    {"CommandStateFailedError", New DigitizerErrorReadingCalibrationsFailed()},
                    {"NoSensorDetectedError", New DigitizerErrorNoSensorsConnected()},
                    {"StartCommandError", New DigitizerErrorSamplingFailed()},
                    {"RunFailedError", New DigitizerErrorSamplingFailed()},
                    {"ExposureTooSoonError", New DigitizerErrorExposureTooSoon()},
                    {"ExcessiveGapsError", New DigitizerErrorDataLoss()},
                    {"ZeroOutOfRangeError", New DigitizerErrorZeroOutOfRange()},
                    {"LoopTimeOutError", New DigitizerErrorDataLoss()},
                    {"LoopSyncError", New DigitizerErrorDataLoss()},
                    {"UsbHandleError", New DigitizerErrorConnectionLost()},
                    {"ConnectionLostError", New DigitizerErrorConnectionLost()},
                    {"AgmsPlusCalibrationReadingFailedError", New DigitizerErrorReadingCalibrationsFailed()},
                    {"AgmsCalibrationMissingError", New DigitizerErrorCalibrationMissing()},
                    {"NoValidTriggerSensorDetectedError", New DigitizerErrorNoValidTriggerSensor()},
                    {"MaxDurationExceededError", New DigitizerErrorMaxDurationExceeded()},
                    {"AgdmIdNotFoundError", New DigitizerErrorSpecifiedAgdmNotConnected()},
                    {"AgmsNotSupportedError", New DigitizerErrorConnectedAgmsNotSupported()},
                    {"IcNotSupportedError", New DigitizerErrorConnectedICNotSupported()},
                    {"DdNotSupportedError", New DigitizerErrorConnectedDDNotSupported()},
                    {"MaNotSupportedError", New DigitizerErrorConnectedMASensorNotSupported()},
                    {"AuxNotSupportedError", New DigitizerErrorConnectedAuxSensorNotSupported()},
                    {"LightNotSupportedError", New DigitizerErrorConnectedLightSensorNotSupported()},
                    {"FileStorageFullError", New DigitizerErrorMeasurementStorageFull()},
                    {"LightNotExclusiveSensor", New DigitizerErrorConnectedLightSensorNotExclusiveSensor()},
                    {"ProfileLoadingError", New ProfileErrorLoadingFailed()},
                    {"DllLoadingError", New DigitizerErrorDllLoadingFailed()},
                    {"FtdiDriverError", New DigitizerErrorFtdiDriverFailure()},
                    {"AgdmNotAvailableError", New DigitizerErrorAgdmNotAvailable()},
                    {"SensorChecksumError", New DigitizerErrorSensorChecksumInvalid()},
                    {"AgdmUsbVoltageError", New DigitizerErrorAgdmUsbVoltageInsufficient()},
                    {"ProfileInvalidError", New ProfileErrorProfileInvalid()},
                    {"ChamberBiasError", New DigitizerErrorChamberBiasOutOfRange()},
                    {"RawDataFileError", New DigitizerErrorRawDataFileFailure()},
                    {"StopCommandError", New DigitizerErrorStopCommandFailed()},
                    {"SamplesLostError", New DigitizerErrorSamplesLost()},
                    {"UsbSyncError", New DigitizerErrorUsbOutOfSync()},
                    {"ConverterOverloadError", New DigitizerErrorConverterOverload()},
                    {"AnalyzeError", New DigitizerErrorAnalyzeFailed()},
                    {"MaBatteryError", New DigitizerErrorMaBatteryFailure()},
                    {"SensorMissingError", New DigitizerErrorSensorMissing()},
                    {"CloseUsbError", New DigitizerErrorCloseUsbFailed()},
                    {"RuntimeError", New DigitizerErrorState()},
                    {"OriginalAgmsRequired", New DigitizerErrorOriginalAgmsRequired()}
                }
            End If

            Return _default

        End Get

    End Property

End Class
