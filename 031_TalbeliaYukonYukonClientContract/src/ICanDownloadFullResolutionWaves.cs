using Talbelia.Yukon.YukonProtocol.Contracts;

namespace Talbelia.Yukon.YukonClient.Contracts
{
    /// <summary>
    /// Implementing this interface that is available a download mechanism for full res waves.
    /// </summary>
    public interface ICanDownloadFullResolutionWaves
    {
        /// <summary>
        /// Downloads the wave with measurementId.
        /// </summary>
        /// <param name="measurementId">Measurement Id of the wave</param>
        void DownloadWave(int measurementId);

        /// <summary>
        /// Cancels an currently running download of a full resolution wave.
        /// </summary>
        void CancelWaveDownload();
    }
}
