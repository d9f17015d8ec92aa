/*
 * Exception that carries a Yukon state alongside the usual message and inner exception, so a
 * handler can read which state was involved. State is set only by the constructors and never
 * changes afterwards.
 */
#region using

using System;
using System.Diagnostics.CodeAnalysis;

#endregion

namespace Talbelia.Yukon.YukonClient.Contracts.Exceptions
{
    /// <summary>
    /// Every constructor requires a state, so the standard parameterless and message-only
    /// constructors are left out on purpose.
    /// </summary>
    [SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")]
    public class DigitizerErrorException : Exception
    {
        private readonly YukonStateBase _state;

        public YukonStateBase State
        {
            get { return _state; }
        }

        /// <summary>
        /// No null check is made, so State can be null.
        /// </summary>
        public DigitizerErrorException(YukonStateBase state)
        {
            _state = state;
        }

        public DigitizerErrorException(YukonStateBase state, String message) : base(message)
        {
            _state = state;
        }

        public DigitizerErrorException(YukonStateBase state, String message, Exception innerException)
            : base(message, innerException)
        {
            _state = state;
        }
    }
}
