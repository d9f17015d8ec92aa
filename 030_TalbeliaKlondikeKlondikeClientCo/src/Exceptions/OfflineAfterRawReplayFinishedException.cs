/*
 * Exception type named for going offline after a raw replay finished. It holds only a message and
 * optional inner exception, through three conventional constructors.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
{
    public class OfflineAfterRawReplayFinishedException : Exception
    {
        public OfflineAfterRawReplayFinishedException()
        {
        }

        public OfflineAfterRawReplayFinishedException(string message) : base(message)
        {
        }

        public OfflineAfterRawReplayFinishedException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
