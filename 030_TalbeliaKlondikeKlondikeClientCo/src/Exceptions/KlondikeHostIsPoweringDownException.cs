/*
 * Exception type named for the host powering down. It holds only a message and an optional inner
 * exception, through the three conventional constructors.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
{
    public class KlondikeHostIsPoweringDownException : Exception
    {
        public KlondikeHostIsPoweringDownException()
        {
        }

        public KlondikeHostIsPoweringDownException(string message) : base(message)
        {
        }

        public KlondikeHostIsPoweringDownException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
