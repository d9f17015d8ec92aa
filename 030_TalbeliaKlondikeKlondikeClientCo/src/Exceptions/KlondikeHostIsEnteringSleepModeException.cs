/*
 * Exception type named for the host entering sleep mode. It holds nothing beyond a message and an
 * optional inner exception, through the three conventional constructors.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
{
    public class KlondikeHostIsEnteringSleepModeException : Exception
    {
        public KlondikeHostIsEnteringSleepModeException()
        {
        }

        public KlondikeHostIsEnteringSleepModeException(string message) : base(message)
        {
        }

        public KlondikeHostIsEnteringSleepModeException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
