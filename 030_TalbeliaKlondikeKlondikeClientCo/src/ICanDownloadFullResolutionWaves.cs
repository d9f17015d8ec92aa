/*
 * Contract that pairs DownloadWave, keyed by a measurement id, with CancelWaveDownload.
 */
namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface ICanDownloadFullResolutionWaves
    {
        void DownloadWave(int measurementId);

        void CancelWaveDownload();
    }
}
