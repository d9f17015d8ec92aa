/*
 * Event data for wave download progress. The value goes unchanged to the protocol's
 * ProgressChangedEventArgs base.
 */
using Talbelia.Klondike.KlondikeProtocol.Contracts;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public class FullResolutionWaveDownloadProgressChangedEventArgs : ProgressChangedEventArgs
    {
        public FullResolutionWaveDownloadProgressChangedEventArgs(double progress) : base(progress)
        {
        }
    }
}
