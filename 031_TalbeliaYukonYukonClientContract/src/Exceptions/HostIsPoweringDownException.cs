/*
 * Derives from Exception and adds nothing. The three constructors mirror the base overloads, so
 * catching code reads Message and InnerException from the base class.
 */
using System;

namespace Talbelia.Yukon.YukonClient.Contracts.Exceptions
{
    public class HostIsPoweringDownException : Exception
    {
        public HostIsPoweringDownException()
        {

        }

        public HostIsPoweringDownException(string message)
            : base(message)
        {

        }

        public HostIsPoweringDownException(string message, Exception innerException)
            : base(message, innerException)
        {

        }
    }
}
