using System;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Reports changes to the zero stabilizing countdown.
    /// </summary>
    public interface IReportZeroStabilizingCountdownDurationData
    {
        /// <summary>
        /// Raised whenever the remaining zero stabilizing countdown time changes.
        /// </summary>
        event EventHandler<YukonDataEventArgs> ZeroStabilizingCountdownDurationDataChanged;
    }
}
