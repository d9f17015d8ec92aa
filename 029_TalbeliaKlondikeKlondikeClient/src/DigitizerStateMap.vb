' Translates digitizer state names, given as strings, into client state objects derived from
' KlondikeStateBase. The shared Default property builds one lookup table on its first read and
' hands that same table to every later caller, so the state objects inside it are shared too.
' Several names lead to the same kind of state, which folds many distinct digitizer conditions
' into fewer client states. The class holds no instance data and is only used through its shared
' property.
Imports Talbelia.Klondike.KlondikeClient.Contracts

''' <summary>
''' Sealed, with a private constructor, so the table can only be reached through the shared property
''' and the class cannot be extended.
''' </summary>
Public NotInheritable Class DigitizerStateMap
    ''' <summary>
    ''' Stays Nothing until Default is first read; from then on it holds the single table that every
    ''' later read returns.
    ''' </summary>
    Private Shared _default As Dictionary(Of String, KlondikeStateBase)

    ''' <summary>
    ''' Private so no instance can be created; all access goes through the shared member.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' No key comparer is given, so names match by exact, case-sensitive ordinal comparison; for
    ''' example "offline" does not find the "Offline" entry.
    ''' </summary>
    Public Shared ReadOnly Property [Default] As Dictionary(Of String, KlondikeStateBase)
        Get
            ' Lazy build: only the first read, when the field is still Nothing, creates and fills
            ' the table, and later reads skip straight to the return.
            If _default Is Nothing Then
                ' Each entry gets its own new instance even when types repeat, so "Undefined",
                ' "Init", "Wait" and "Command" hold four separate ReadingCalibrationState objects.
                ' Mappings group causes: "ExcessiveGapsError", "LoopTimeOutError" and
                ' "LoopSyncError" all become DigitizerErrorDataLoss. "ZeroRefine" maps to
                ' ReadyState rather than a zeroing state.
                _default = New Dictionary(Of String, KlondikeStateBase) From {
                    {"Undefined", New ReadingCalibrationState},
                    {"Offline", New OfflineState},
                    {"OfflineAfterRawReplayFinished", New OfflineAfterRawReplayFinishedState},
                    {"OfflineAfterProfileMeasurementCountReached", New OfflineAfterProfileMeasurementCountReachedState},
                    {"Init", New ReadingCalibrationState},
                    {"Wait", New ReadingCalibrationState},
                    {"Command", New ReadingCalibrationState},
                    {"ZeroInit", New ZeroInitializingState},
                    {"ZeroRefine", New ReadyState},
                    {"ReadyForExternalTrigger", New ReadyForExternalTriggerState},
                    {"ZeroStabilize", New ZeroStabilizingState},
                    {"RadiationMeasurement", New MeasuringState},
                    {"FreeRunMeasuring", New FreeRunMeasuringState},
                    {"Error", New DigitizerErrorState},
                    {"UndefinedError", New DigitizerErrorState},
                    {"InitCommunicationError", New DigitizerErrorNotConnected},
                    {"CommandStateFailedError", New DigitizerErrorReadingCalibrationsFailed},
                    {"NoSensorDetectedError", New DigitizerErrorNoSensorsConnected},
                    {"StartCommandError", New DigitizerErrorSamplingFailed},
                    {"RunFailedError", New DigitizerErrorSamplingFailed},
                    {"ExposureTooSoonError", New DigitizerErrorExposureTooSoon},
                    {"ExcessiveGapsError", New DigitizerErrorDataLoss},
                    {"ZeroOutOfRangeError", New DigitizerErrorZeroOutOfRange},
                    {"LoopTimeOutError", New DigitizerErrorDataLoss},
                    {"LoopSyncError", New DigitizerErrorDataLoss},
                    {"UsbHandleError", New DigitizerErrorConnectionLost},
                    {"ConnectionLostError", New DigitizerErrorConnectionLost},
                    {"AgmsPlusCalibrationReadingFailedError", New DigitizerErrorReadingCalibrationsFailed},
                    {"AgmsCalibrationMissingError", New DigitizerErrorCalibrationMissing},
                    {"NoValidTriggerSensorDetectedError", New DigitizerErrorNoValidTriggerSensor},
                    {"MaxDurationExceededError", New DigitizerErrorMaxDurationExceeded},
                    {"AgdmIdNotFoundError", New DigitizerErrorSpecifiedAgdmNotConnected},
                    {"AgmsNotSupportedError", New DigitizerErrorConnectedAgmsNotSupported},
                    {"IcNotSupportedError", New DigitizerErrorConnectedICNotSupported},
                    {"DdNotSupportedError", New DigitizerErrorConnectedDDNotSupported},
                    {"MaNotSupportedError", New DigitizerErrorConnectedMASensorNotSupported},
                    {"AuxNotSupportedError", New DigitizerErrorConnectedAuxSensorNotSupported},
                    {"LightNotSupportedError", New DigitizerErrorConnectedLightSensorNotSupported},
                    {"FileStorageFullError", New DigitizerErrorMeasurementStorageFull},
                    {"LightNotExclusiveSensor", New DigitizerErrorConnectedLightSensorNotExclusiveSensor},
                    {"ProfileLoadingError", New ProfileErrorLoadingFailed},
                    {"DllLoadingError", New DigitizerErrorDllLoadingFailed},
                    {"FtdiDriverError", New DigitizerErrorFtdiDriverFailure},
                    {"AgdmNotAvailableError", New DigitizerErrorAgdmNotAvailable},
                    {"SensorChecksumError", New DigitizerErrorSensorChecksumInvalid},
                    {"AgdmUsbVoltageError", New DigitizerErrorAgdmUsbVoltageInsufficient},
                    {"ProfileInvalidError", New ProfileErrorProfileInvalid},
                    {"ChamberBiasError", New DigitizerErrorChamberBiasOutOfRange},
                    {"RawDataFileError", New DigitizerErrorRawDataFileFailure},
                    {"StopCommandError", New DigitizerErrorStopCommandFailed},
                    {"SamplesLostError", New DigitizerErrorSamplesLost},
                    {"UsbSyncError", New DigitizerErrorUsbOutOfSync},
                    {"ConverterOverloadError", New DigitizerErrorConverterOverload},
                    {"AnalyzeError", New DigitizerErrorAnalyzeFailed},
                    {"MaBatteryError", New DigitizerErrorMaBatteryFailure},
                    {"SensorMissingError", New DigitizerErrorSensorMissing},
                    {"CloseUsbError", New DigitizerErrorCloseUsbFailed}
                }
            End If

            ' Returns the stored table itself rather than a copy, so every caller sees the same
            ' dictionary and the same state objects in it.
            Return _default
        End Get
    End Property
End Class
