/*
 * Exception that pairs a message with an integer error code, read through ErrorCode. Its
 * constructors cover every mix of message, code and inner exception.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
{
    public class WrappedSocketException : Exception
    {
        /// <summary>
        /// Assigned only in constructors. It stays 0 when a constructor without errorCode is used,
        /// so a default 0 cannot be told apart from an explicitly passed 0.
        /// </summary>
        private int _ErrorCode;

        public int ErrorCode => _ErrorCode;

        public WrappedSocketException()
        {
        }

        public WrappedSocketException(string message, int errorCode) : base(message)
        {
            _ErrorCode = errorCode;
        }

        public WrappedSocketException(string message) : base(message)
        {
        }

        public WrappedSocketException(string message, Exception innerException) : base(message, innerException)
        {
        }

        public WrappedSocketException(string message, int errorCode, Exception innerException) : base(message, innerException)
        {
            _ErrorCode = errorCode;
        }
    }
}
