namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// If implementing type has Settings, this interface provides the possibility to change the digitizer settings.
    /// </summary>
    public interface ICanSetYukonSettings
    {
        /// <summary>
        /// Set settings to digitizer.
        /// </summary>
        /// <param name="settings">Settings to be set to digitizer.</param>
        void SetSettings(YukonDataDictionary settings);
    }
}
