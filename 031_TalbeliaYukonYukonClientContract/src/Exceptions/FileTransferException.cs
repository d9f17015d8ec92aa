/*
 * Declares an exception type with no members of its own. Each constructor only forwards its
 * message, or message and inner cause, to Exception.
 */
using System;

namespace Talbelia.Yukon.YukonClient.Contracts.Exceptions
{
    public class FileTransferException : Exception
    {
        public FileTransferException()
        {

        }

        public FileTransferException(string message)
            : base(message)
        {

        }

        public FileTransferException(string message, Exception innerException)
            : base(message, innerException)
        {

        }
    }
}
