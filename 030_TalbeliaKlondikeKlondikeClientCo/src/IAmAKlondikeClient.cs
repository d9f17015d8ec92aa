/*
 * Combined client contract that joins the session, state, measurement, settings, wave download,
 * battery, sleep and trigger role interfaces into one type.
 */
using Talbelia.Klondike.KlondikeClient.Contracts;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface IAmAKlondikeClient 
        : 
        IControlAKlondikeSession,
        IReportAKlondikeState,
        IRecordKlondikeMeasurements,
        IReportKlondikeSettings,
        ISetKlondikeSettings,
        ICanSkipZeroStabilizing,
        ICanDownloadFullResolutionWaves,
        IReportFullResolutionWaves,
        IReportBatteryData,
        ICanCancelPendingSleep,
        IReportPendingSleepTimeData,
        IReportTriggerModeData,
        ICanManualRecordMeasurements
    {
        /// <summary>
        /// This is the only member added beyond the inherited ones, and it can be both read and
        /// written, unlike the event-only state reporting.
        /// </summary>
        KlondikeStateBase State { get; set;}
    }
}
