/*
 * Progress event arguments for a full-resolution wave download, passing the value to the protocol
 * contracts' base class.
 */
#region using

using Talbelia.Yukon.YukonProtocol.Contracts;

#endregion

namespace Talbelia.Yukon.YukonClient.Contracts
{
    public class FullResolutionWaveDownloadProgressChangedEventArgs : ProgressChangedEventArgs
    {
        public FullResolutionWaveDownloadProgressChangedEventArgs(double progress) : base(progress) {}
    }
}
