Imports Talbelia.Yukon.YukonClient.Contracts

''' <summary>
''' What a sequence offers the client: every request and event of the client contract, without
''' the session control and state property of IAmAYukonClient.
''' </summary>
Public Interface IHaveYukonState
    Inherits IReportAYukonState, IRecordMeasurements, IReportYukonSettings, IReportFullResolutionWaves,
        IReportBatteryData, IReportPendingSleepTimeData, IReportTriggerModeData, IReportZeroStabilizingCountdownDurationData,
        ICanSetYukonSettings, ICanGetYukonSettings, ICanSkipZeroStabilizing, ICanDownloadFullResolutionWaves,
        ICanCancelPendingSleep, ICanManualRecordMeasurements, ICanReanalizeRawData, ICanUpdateMeasurementProfileLibrary,
        ICanInitializeFileTransfer, ICanTransferAFile, ICanFinalizeFileTransfer, ICanAbortFileTransfer
End Interface

''' <summary>
''' Cancel asks a running sequence to end.
''' </summary>
Public Interface ICanCancelSequences
    Sub Cancel()
End Interface

''' <summary>
''' A sequence the client runs: Execute performs one run (the loop sequence runs until
''' canceled), Reset clears pending requests.
''' </summary>
Public Interface IAmAYukonSequence
    Inherits IHaveYukonState, ICanBeExecuted, ICanBeReset, ICanCancelSequences
End Interface
