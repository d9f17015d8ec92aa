using Talbelia.Yukon.YukonProtocol.Contracts;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Main interface for the yukon client. Objects that realize this interface are able to:
    /// - start/stop reading data from digitizer
    /// - get/set settings
    /// - download full resolution waves of a measurement
    /// - get/set the yukon client state 
    /// - skip the waiting for dark current stabilization
    /// </summary>
    public interface IAmAYukonClient : IControlAYukonSession,
                                       IReportAYukonState,
                                       IRecordMeasurements,
                                       IReportYukonSettings,
                                       IReportFullResolutionWaves,
                                       IReportBatteryData,
                                       IReportPendingSleepTimeData,
                                       IReportTriggerModeData,
                                       IReportZeroStabilizingCountdownDurationData,
                                       ICanSetYukonSettings,
                                       ICanGetYukonSettings,
                                       ICanSkipZeroStabilizing,
                                       ICanDownloadFullResolutionWaves,
                                       ICanCancelPendingSleep,
                                       ICanManualRecordMeasurements,
                                       ICanReanalizeRawData,
                                       ICanUpdateMeasurementProfileLibrary,
                                       ICanInitializeFileTransfer,
                                       ICanTransferAFile,
                                       ICanFinalizeFileTransfer,
                                       ICanAbortFileTransfer
    {
        /// <summary>
        /// The current <i>public</i> state of the yukon client.
        /// </summary>
        YukonStateBase State { get; set; }
    }
}
