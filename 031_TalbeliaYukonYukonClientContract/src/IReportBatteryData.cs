using System;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Reports an battery data changed.
    /// </summary>
    public interface IReportBatteryData
    {
        /// <summary>
        /// Raised whenever the battery data changes.
        /// </summary>
        event EventHandler<YukonDataEventArgs> BatteryDataChanged;
    }
}
