/*
 * Contract that raises BatteryDataChanged, with the battery values held in a
 * KlondikeDataDictionary.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface IReportBatteryData
    {
        event EventHandler<KlondikeDataEventArgs> BatteryDataChanged;
    }
}
