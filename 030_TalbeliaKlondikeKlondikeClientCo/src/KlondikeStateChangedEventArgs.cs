/*
 * Event data that carries one KlondikeStateBase. The constructor sets it, State exposes it
 * read-only, and null is not rejected.
 */
namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    using System;

    public class KlondikeStateChangedEventArgs : EventArgs
    {
        private KlondikeStateBase _state;

        public KlondikeStateBase State => this._state;

        public KlondikeStateChangedEventArgs(KlondikeStateBase state)
        {
            this._state = state;
        }
    }
}
