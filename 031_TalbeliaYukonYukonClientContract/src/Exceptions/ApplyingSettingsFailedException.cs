/*
 * Declares a plain exception type derived from Exception that adds no state; its constructors pass
 * an optional message and inner exception straight to the base class.
 */
using System;

namespace Talbelia.Yukon.YukonClient.Contracts.Exceptions
{
    public class ApplyingSettingsFailedException : Exception
    {
        public ApplyingSettingsFailedException()
        {

        }

        public ApplyingSettingsFailedException(string message)
            : base(message)
        {

        }

        public ApplyingSettingsFailedException(string message, Exception innerException)
            : base(message, innerException)
        {

        }
    }
}
