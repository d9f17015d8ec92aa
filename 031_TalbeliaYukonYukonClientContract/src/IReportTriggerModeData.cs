using System;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Reports an trigger changed.
    /// </summary>
    public interface IReportTriggerModeData
    {
        /// <summary>
        /// Raised whenever the trigger mode data changes.
        /// </summary>
        event EventHandler<YukonDataEventArgs> TriggerModeDataChanged;
    }
}
