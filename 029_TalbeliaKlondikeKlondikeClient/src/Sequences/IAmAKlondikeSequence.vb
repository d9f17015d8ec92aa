Imports Talbelia.Klondike.KlondikeClient.Contracts

Namespace Sequences
''' <summary>
''' A sequence the client runs as its session loop: it executes, resets, cancels, takes the
''' client's requests and reports what it reads from the device through events.
''' </summary>
Public Interface IAmAKlondikeSequence
    Inherits IProvideKlondikeState, IProvideKlondikeSettings, IProvideKlondikeData,
        ICanBeExecuted, ICanBeReset, Contracts.ICanBeCanceled,
        ISetKlondikeSettings, ICanSkipZeroStabilizing, ICanDownloadFullResolutionWaves,
        ICanCancelPendingSleep, ICanManualRecordMeasurements
End Interface

''' <summary>
''' Reports the state of the device and its measurements.
''' </summary>
Public Interface IProvideKlondikeState
    Inherits IReportAKlondikeState, IRecordKlondikeMeasurements
End Interface

''' <summary>
''' Reports the settings read from the device.
''' </summary>
Public Interface IProvideKlondikeSettings
    Inherits IReportKlondikeSettings
End Interface

''' <summary>
''' Reports the waves, battery, pending sleep and trigger mode data read from the device.
''' </summary>
Public Interface IProvideKlondikeData
    Inherits IReportFullResolutionWaves, IReportBatteryData, IReportPendingSleepTimeData, IReportTriggerModeData
End Interface
End Namespace
