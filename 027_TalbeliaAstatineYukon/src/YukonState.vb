''' <summary>
''' Values number from 0 in declaration order, so reordering or inserting changes stored numbers.
''' Offline is 0 and the default.
''' </summary>
Public Enum YukonState
    Offline
    RawReplayFinished
    ProfileMeasurementCountReached
    Connecting
    Connected
    Disconnecting
    Reconnecting
    ''' <summary>
    ''' Error states fall in two runs, 7–19 and 31–59, so one numeric range cannot test for an
    ''' error.
    ''' </summary>
    [Error]
    ErrorHostNotFound
    ErrorT3NotFound
    ErrorConnectionAborted
    ErrorDisconnectingFailed
    ErrorCommunicationError
    ErrorDownloadingWaveFailed
    ErrorApplyingSettingsFailed
    ErrorT3IsEnteringSleepMode
    ErrorT3IsPoweringDown
    ErrorT3IsSwitchedOff
    ErrorWifiConnectingFailed
    ErrorHostNotIdleOnConnect
    ReadingCalibration
    ZeroInitializing
    ZeroStabilizing
    Ready
    Measuring
    RetrievingResults
    ApplyingSettings
    DownloadingWave
    SleepPending
    Stopping
    ReanalizingRawData
    ErrorDigitizerGeneral
    ErrorDigitizerNotConnected
    ErrorDigitizerReadingCalibrationsFailed
    ErrorDigitizerCalibrationMissing
    ErrorDigitizerNoSensorsConnected
    ErrorDigitizerSamplingFailed
    ErrorDigitizerDataLoss
    ErrorDigitizerZeroOutOfRange
    ErrorDigitizerConnectionLost
    ErrorDigitizerNoValidTriggerSensor
    ErrorDigitizerMaxDurationExceeded
    ErrorProfileLoadingFailed
    ErrorDllLoadingFailed
    ErrorFtdiDriverFailure
    ErrorSensorChecksumInvalid
    ErrorAgdmUsbVoltageInsufficient
    ErrorProfileInvalid
    ErrorChamberBiasOutOfRange
    ErrorRawDataFileFailure
    ErrorSamplesLost
    ErrorUsbOutOfSync
    ErrorConverterOverload
    ErrorAnalyzeFailed
    ErrorMaBatteryFailure
    ErrorSensorMissing
    ErrorCloseUsbFailed
    ErrorLegacyAgmsNotSupported
    ErrorOriginalAgmsRequired
    ErrorFileTransferFailed
End Enum
