' States of the Klondike connection and measurement lifecycle: connection steps, general Error
' values, measurement phases, and digitizer errors.
Namespace Klondike
    ''' <summary>
    ''' The default value is Offline. Members have implicit integer values in declaration order, so
    ''' inserting a member shifts the numbers of every member after it.
    ''' </summary>
    Public Enum KlondikeState
        Offline
        ScanningForWifi
        JoiningWifi
        WifiStabilizing
        StartingKlondikeService
        Connecting
        Connected
        Disconnecting
        Reconnecting
        StoppingKlondikeService
        [Error]
        ErrorNoWifiAdapterAvailable
        ErrorWifiNotFound
        ErrorMoreThanOneWifiFound
        ErrorWifiAutoJoinFailed
        ErrorKlondikeServiceStartFailed
        ErrorHostNotFound
        ErrorNuggetNotFound
        ErrorConnectionAborted
        ErrorDisconnectingFailed
        ErrorCommunicationError
        ErrorDownloadingWaveFailed
        ErrorApplyingSettingsFailed
        ErrorNuggetIsEnteringSleepMode
        ErrorNuggetIsPoweringDown
        ErrorNuggetIsSwitchedOff
        ReadingCalibration
        ZeroInitializing
        ZeroStabilizing
        Ready
        Measuring
        RetrievingResults
        ApplyingSettings
        DownloadingWave
        SleepPending

        ''' <summary>
        ''' Digitizer errors, declared after the measurement phases.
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

        ''' <summary>
        ''' Two further digitizer errors about triggering and measurement duration.
        ''' </summary>
        ErrorDigitizerNoValidTriggerSensor
        ErrorDigitizerMaxDurationExceeded
    End Enum
End Namespace
