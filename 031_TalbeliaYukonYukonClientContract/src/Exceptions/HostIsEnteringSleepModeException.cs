/*
 * Declares an exception class that carries only what Exception already holds, built through the
 * usual parameterless, message, and message-plus-inner-exception constructors.
 */
using System;

namespace Talbelia.Yukon.YukonClient.Contracts.Exceptions
{
    public class HostIsEnteringSleepModeException : Exception
    {
        public HostIsEnteringSleepModeException()
        {

        }

        public HostIsEnteringSleepModeException(string message)
            : base(message)
        {

        }

        public HostIsEnteringSleepModeException(string message, Exception innerException)
            : base(message, innerException)
        {

        }
    }
}
