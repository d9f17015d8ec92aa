using System;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Reports state change.
    /// </summary>
    public interface IReportAYukonState
    {
        /// <summary>
        /// Raised whenever the session moves into a new state.
        /// </summary>
        event EventHandler<YukonStateChangedEventArgs> StateChanged;
    }
}
