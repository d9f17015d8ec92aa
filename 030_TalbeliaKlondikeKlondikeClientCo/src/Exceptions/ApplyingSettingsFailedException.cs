/*
 * Exception type for a failed attempt to apply settings. It derives straight from Exception and
 * offers the three conventional constructors, without extra data.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
{
    public class ApplyingSettingsFailedException : Exception
    {
        public ApplyingSettingsFailedException()
        {
        }

        public ApplyingSettingsFailedException(string message) : base(message)
        {
        }

        public ApplyingSettingsFailedException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
