using System;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// To reanalize measurements from raw data.
    /// </summary>
    public interface ICanReanalizeRawData
    {
        /// <summary>
        /// Raised with the results once re-analysis of the raw data has finished.
        /// </summary>
        event EventHandler<YukonDataEventArgs> ReanalizingRawDataFinished;

        /// <summary>
        /// Reanalizes the measurements from the current raw data file.
        /// </summary>
        /// <param name="settings">Defines settings used to re-analyzing data.</param>
        void ReanalizeRawData(YukonDataDictionary settings);
    }
}
