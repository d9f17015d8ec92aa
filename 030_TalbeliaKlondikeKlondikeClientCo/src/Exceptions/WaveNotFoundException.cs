/*
 * Exception type for a wave that could not be found. It carries only a message and an optional
 * inner exception.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
{
    public class WaveNotFoundException : Exception
    {
        public WaveNotFoundException()
        {
        }

        public WaveNotFoundException(string message) : base(message)
        {
        }

        public WaveNotFoundException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
