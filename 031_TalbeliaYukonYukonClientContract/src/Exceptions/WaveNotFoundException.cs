/*
 * Subclasses Exception purely to give callers a distinct type to catch. Message and inner
 * exception, when supplied, are stored by the base class.
 */
using System;

namespace Talbelia.Yukon.YukonClient.Contracts.Exceptions
{
    public class WaveNotFoundException : Exception
    {
        public WaveNotFoundException()
        {

        }

        public WaveNotFoundException(string message)
            : base(message)
        {

        }

        public WaveNotFoundException(string message, Exception innerException)
            : base(message, innerException)
        {

        }
    }
}
