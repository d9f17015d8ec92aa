/*
 * Contract that raises PendingSleepTimeDataChanged, with its values in a KlondikeDataDictionary.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface IReportPendingSleepTimeData
    {
        event EventHandler<KlondikeDataEventArgs> PendingSleepTimeDataChanged;
    }
}
