#region using

using System;

#endregion

namespace Talbelia.Yukon.YukonClient.Contracts.Exceptions
{
    /// <summary>
    /// Exception is thrown if a specified command is not allowed in according to the yukon session's current state.
    /// </summary>
    public class CommandNotAllowedException : InvalidOperationException
    {
        public CommandNotAllowedException() { }

        public CommandNotAllowedException(String message) : base(message) { }

        public CommandNotAllowedException(String message, Exception inner) : base(message, inner) { }

        /// <summary>
        /// Builds the message as the command name followed by the state in quotes, for example
        /// "Start not allowed in state 'Idle'!".
        /// </summary>
        public CommandNotAllowedException(string command, string state)
            : this(command + " not allowed in state '" + state + "'!") { }
    }
}
