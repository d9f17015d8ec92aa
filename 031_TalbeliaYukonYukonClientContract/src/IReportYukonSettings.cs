using System;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Reports the digitizer's settings.
    /// </summary>
    public interface IReportYukonSettings
    {
        /// <summary>
        /// Reports digitizer settings changed.
        /// </summary>
        event EventHandler<YukonSettingsChangedEventArgs> SettingsChanged;
    }
}
