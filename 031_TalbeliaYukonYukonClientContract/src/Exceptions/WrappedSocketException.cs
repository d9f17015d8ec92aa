/*
 * Extends Exception with a read-only integer error code next to the usual message and inner
 * exception. Only constructors taking errorCode assign it.
 */
using System;

namespace Talbelia.Yukon.YukonClient.Contracts.Exceptions
{
    public class WrappedSocketException : Exception
    {
        /// <summary>
        /// Written only in constructors. Without errorCode it keeps the int default of 0, so 0
        /// cannot tell an unset code from a passed zero.
        /// </summary>
        int _ErrorCode;
        public int ErrorCode
        {
            get { return _ErrorCode; }
        }

        public WrappedSocketException()
        {

        }

        public WrappedSocketException(string message, int errorCode)
            : base(message)
        {
            _ErrorCode = errorCode;
        }

        public WrappedSocketException(string message)
            : base(message)
        {

        }

        public WrappedSocketException(string message, Exception innerException)
            : base(message, innerException)
        {

        }

        /// <summary>
        /// Forwards message and inner exception to the base, then records errorCode, so the cause
        /// and the numeric code travel together.
        /// </summary>
        public WrappedSocketException(string message, int errorCode, Exception innerException)
            : base(message, innerException)
        {
            _ErrorCode = errorCode;
        }
    }
}
