/*
 * Signals that a command was refused in a given state. Since it derives from
 * InvalidOperationException, any handler that catches that base type also catches it.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
{
    public class CommandNotAllowedException : InvalidOperationException
    {
        public CommandNotAllowedException()
        {
        }

        public CommandNotAllowedException(string message)
            : base(message)
        {
        }

        public CommandNotAllowedException(string message, Exception inner)
            : base(message, inner)
        {
        }

        /// <summary>
        /// Builds the message from both names: command "Start" with state "Measuring" gives "Start
        /// not allowed in state 'Measuring'!". A literal null second argument is ambiguous against
        /// the (string, Exception) overload.
        /// </summary>
        public CommandNotAllowedException(string command, string state)
            : this(command + " not allowed in state '" + state + "'!")
        {
        }
    }
}
