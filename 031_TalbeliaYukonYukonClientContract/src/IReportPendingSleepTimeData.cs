using System;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Reports an pending sleep time data changed.
    /// </summary>
    public interface IReportPendingSleepTimeData
    {
        /// <summary>
        /// Raised whenever the remaining time before a pending sleep changes.
        /// </summary>
        event EventHandler<YukonDataEventArgs> PendingSleepTimeDataChanged;
    }
}
