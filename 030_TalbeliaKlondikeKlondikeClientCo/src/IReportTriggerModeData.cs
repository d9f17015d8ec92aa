/*
 * Contract that raises TriggerModeDataChanged, with its values in a KlondikeDataDictionary.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface IReportTriggerModeData
    {
        event EventHandler<KlondikeDataEventArgs> TriggerModeDataChanged;
    }
}
