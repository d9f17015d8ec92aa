/*
 * Exception type named for going offline once the profile measurement count is reached. It has no
 * fields of its own, only a message and optional inner exception, through the three conventional
 * constructors.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
{
    public class OfflineAfterProfileMeasurementCountReachedException : Exception
    {
        public OfflineAfterProfileMeasurementCountReachedException()
        {
        }

        public OfflineAfterProfileMeasurementCountReachedException(string message) : base(message)
        {
        }

        public OfflineAfterProfileMeasurementCountReachedException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
