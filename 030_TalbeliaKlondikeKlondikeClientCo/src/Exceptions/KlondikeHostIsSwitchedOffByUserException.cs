/*
 * Exception type named for the host being switched off by the user. It holds only a message and an
 * optional inner exception, via three conventional constructors.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
{
    public class KlondikeHostIsSwitchedOffByUserException : Exception
    {
        public KlondikeHostIsSwitchedOffByUserException()
        {
        }

        public KlondikeHostIsSwitchedOffByUserException(string message) : base(message)
        {
        }

        public KlondikeHostIsSwitchedOffByUserException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
