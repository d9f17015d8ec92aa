''' <summary>
''' Values number from 0 in declaration order, so reordering or inserting changes stored numbers.
''' Offline is 0 and the default.
''' </summary>
Public Enum YukonState
    Offline
    RawReplayFinished
    ProfileMeasurementCountReached
    ''' <summary>
    ''' Connecting is 3, so the connection lifecycle Connecting, Connected, Disconnecting and
    ''' Reconnecting takes 3 through 6, and the generic [Error] follows at 7 as the first member of
    ''' the first error run.
    ''' </summary>
    Connecting
    Connected
    Disconnecting
    Reconnecting
    ''' <summary>
    ''' Error states fall in two runs, 7–19 and 31–59, so one numeric range cannot test for an
    ''' error.
    ''' </summary>
    [Error]
    ''' <summary>
    ''' ErrorHostNotFound is 8, and the first error run continues one per name up to
    ''' ErrorHostNotIdleOnConnect at 19.
    ''' </summary>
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
    ''' <summary>
    ''' ReadingCalibration is 20, so the operational states from here through ReanalizingRawData
    ''' take 20–30 and sit between the two error runs.
    ''' </summary>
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
    ''' <summary>
    ''' ErrorDigitizerGeneral is 31, opening the second error run that ends with
    ''' ErrorFileTransferFailed at 59.
    ''' </summary>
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
    ''' <summary>
    ''' From here on: names that view models of this and other versions use and that YukonStateMap
    ''' never produces.
    ''' </summary>
    ActivationTerminated
    ''' <summary>
    ''' With ActivationTerminated at 60, ActivityRunning is 61, and the list continues one per name
    ''' up to WaitingForStartLiveView at 129.
    ''' </summary>
    ActivityRunning
    ActivityRunningCancelling
    ActivityRunningError
    ActivityRunningStep
    BusyChangeSelectedInterface
    BusyChangeSelectedInterfaceApplyingSettings
    BusyChangeSelectedInterfaceCheckingConnection
    BusyChangeSelectedInterfaceConnecting
    BusyChangeSelectedInterfaceDisconnecting
    BusyChangeSelectedInterfaceFailed
    BusyResetDevice
    BusyResetDeviceErrorCritical
    BusyResetDeviceIsChecking
    BusyResetDeviceSuccessful
    BusyResettingHardware
    BusySelectAccessPoint
    BusySelectAccessPointCheckingConnection
    BusySelectAccessPointSendingRequest
    BusySelectInternalAccessPointError
    BusySelectInternalAccessPointSuccessful
    BusySwitchAccessPoint
    BusySwitchAccessPointConfiguring
    BusySwitchAccessPointDetecting
    BusySwitchAccessPointDisconnecting
    BusySwitchAccessPointError
    BusySwitchAccessPointToWifiDirectError
    BusySwitchAccessPointToWifiDirectInProgress
    CableCalibrationLiveView
    CalibrationReady
    ChargerConnected
    Charging
    ConnectCriticalError
    ConnectCriticalErrorBootLoaderStuck
    ConnectCriticalErrorBootLoaderUpdateFailed
    ConnectCriticalErrorCheckReconnectError
    ConnectCriticalErrorConnectionUnstable
    ConnectCriticalErrorDeviceNotSupported
    ConnectErrorCheckCompatibility
    ConnectErrorIdentify
    ConnectErrorInitConnection
    ConnectErrorSoftwareUpdateError
    DialogShown
    DischargeTerminated
    DisconnectCriticalError
    DisconnectCriticalErrorAttemptToReconnect
    DisconnectCriticalErrorFindingAttempt
    DisconnectError
    DisconnectSuccessful
    ErrorDeviceDisconnected
    ErrorProfileNotFound
    Finished
    Initializing
    LiveView
    MeasurementInterval
    MeasurementIntervalLiveView
    MeasurementIntervalStoppingLiveView
    NoDevice
    NotInitialized
    Off
    Prepared
    Preparing4Measurement
    Recording
    RecordingTerminated
    Standby
    Timeout
    Undefined
    Unknown
    UnknownError
    ''' <summary>
    ''' A new member without an explicit value belongs above this point. Placed after the alias
    ''' block, it would take the previous alias's value plus one: after ApplyingSettingsFailed (14)
    ''' it would become 15 and collide with ErrorT3IsEnteringSleepMode.
    ''' </summary>
    WaitingForStartLiveView
    ''' <summary>
    ''' Other names that view models use for states the map produces; each has that state's value.
    ''' </summary>
    Online = Connected
    ''' <summary>
    ''' Disconnected is 0, so an uninitialized YukonState equals Disconnected as well as Offline.
    ''' </summary>
    Disconnected = Offline
    MeasurementRunning = Measuring
    DownloadingFullResolutionWave = DownloadingWave
    HostNotFound = ErrorHostNotFound
    HostNotIdleOnConnect = ErrorHostNotIdleOnConnect
    CommunicationError = ErrorCommunicationError
    ConnectionAborted = ErrorConnectionAborted
    ''' <summary>
    ''' ConnectionAborted and ConnectionAbortedError both resolve to 10, so three names share that
    ''' value with ErrorConnectionAborted.
    ''' </summary>
    ConnectionAbortedError = ErrorConnectionAborted
    DisconnectingFailed = ErrorDisconnectingFailed
    DownloadingWaveFailed = ErrorDownloadingWaveFailed
    ''' <summary>
    ''' ApplyingSettingsFailed is 14. The alias block adds no new numbers, so the highest distinct
    ''' value stays 129.
    ''' </summary>
    ApplyingSettingsFailed = ErrorApplyingSettingsFailed
End Enum
