/*
 * Exception type for a failed full resolution wave download. It adds nothing to Exception beyond
 * the three conventional constructors, and an inner exception can hold the underlying cause.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
{
    public class FullResolutionWaveDownloadFailedException : Exception
    {
        public FullResolutionWaveDownloadFailedException()
        {
        }

        public FullResolutionWaveDownloadFailedException(string message) : base(message)
        {
        }

        public FullResolutionWaveDownloadFailedException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
