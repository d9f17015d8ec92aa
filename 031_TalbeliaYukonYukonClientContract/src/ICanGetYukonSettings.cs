namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// If the imleemting type has settings, this interface provides an method to get the settings from digitizer and integrates all
    /// connected sensors and their supported features.
    /// </summary>
    public interface ICanGetYukonSettings
    {
        /// <summary>
        /// Start reading settings from digitizer and integrate with connected sensors.
        /// </summary>
        void GetSettings();
    }
}
