/*
 * Contract that raises StateChanged, with the new KlondikeStateBase inside the event data.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface IReportAKlondikeState
    {
        event EventHandler<KlondikeStateChangedEventArgs> StateChanged;
    }
}
