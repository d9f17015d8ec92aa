using System;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Reports full res waves available.
    /// </summary>
    public interface IReportFullResolutionWaves
    {
        /// <summary>
        /// Full res wave is available.
        /// </summary>
        event EventHandler<FullResolutionWaveAvailableEventArgs> FullResolutionWaveAvailable;

        /// <summary>
        /// Full res wave is missing. Normaly the full res wave is not available anymore because the measurement was reanalized.
        /// </summary>
        event EventHandler<FullResolutionWaveMissingEventArgs> FullResolutionWaveMissing;

        /// <summary>
        /// Reports download progress change.
        /// </summary>
        event EventHandler<FullResolutionWaveDownloadProgressChangedEventArgs> FullResolutionWaveDownloadProgressChanged;
    }
}
