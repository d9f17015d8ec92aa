/*
 * Subclasses Exception without adding fields or behaviour. Callers can raise it bare, with a
 * message, or with a message wrapping an inner exception that the base class keeps.
 */
using System;

namespace Talbelia.Yukon.YukonClient.Contracts.Exceptions
{
    public class FullResolutionWaveDownloadFailedException : Exception
    {
        public FullResolutionWaveDownloadFailedException()
        {

        }

        public FullResolutionWaveDownloadFailedException(string message)
            : base(message)
        {

        }

        public FullResolutionWaveDownloadFailedException(string message, Exception innerException)
            : base(message, innerException)
        {

        }
    }
}
