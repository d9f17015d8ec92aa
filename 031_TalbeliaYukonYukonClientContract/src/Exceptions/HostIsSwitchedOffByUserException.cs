/*
 * Declares a member-free exception type over Exception whose constructors accept nothing, a
 * message, or a message with the inner exception that caused it.
 */
using System;

namespace Talbelia.Yukon.YukonClient.Contracts.Exceptions
{
    public class HostIsSwitchedOffByUserException : Exception
    {
        public HostIsSwitchedOffByUserException()
        {

        }

        public HostIsSwitchedOffByUserException(string message)
            : base(message)
        {

        }

        public HostIsSwitchedOffByUserException(string message, Exception innerException)
            : base(message, innerException)
        {

        }
    }
}
