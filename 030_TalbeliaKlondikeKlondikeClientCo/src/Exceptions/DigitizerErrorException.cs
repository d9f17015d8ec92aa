/*
 * Exception that carries a KlondikeStateBase alongside the usual message and inner exception. A
 * handler can read the accompanying state back through State.
 */
using System;
using System.Diagnostics.CodeAnalysis;

namespace Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
{
    /// <summary>
    /// Every constructor requires a state, so the standard parameterless and message-only forms are
    /// absent, and the attribute silences the analysis rule about that.
    /// </summary>
    [SuppressMessage("Microsoft.Design", "CA1032:ImplementStandardExceptionConstructors")]
    public class DigitizerErrorException : Exception
    {
        /// <summary>
        /// Set once by each constructor and not checked for null.
        /// </summary>
        private readonly KlondikeStateBase _state;

        public KlondikeStateBase State => _state;

        public DigitizerErrorException(KlondikeStateBase state)
        {
            _state = state;
        }

        public DigitizerErrorException(KlondikeStateBase state, string message) : base(message)
        {
            _state = state;
        }

        public DigitizerErrorException(KlondikeStateBase state, string message, Exception innerException)
            : base(message, innerException)
        {
            _state = state;
        }
    }
}
