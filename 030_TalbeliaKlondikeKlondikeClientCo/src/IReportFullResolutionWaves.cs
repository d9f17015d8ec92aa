/*
 * Event contract for the outcomes of a wave download. It reports the wave data when available, its
 * NuggetRawId when missing, and progress updates along the way.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface IReportFullResolutionWaves
    {
        event EventHandler<FullResolutionWaveAvailableEventArgs> FullResolutionWaveAvailable;

        event EventHandler<FullResolutionWaveMissingEventArgs> FullResolutionWaveMissing;

        event EventHandler<FullResolutionWaveDownloadProgressChangedEventArgs> FullResolutionWaveDownloadProgressChanged;
    }
}
