/*
 * Contract that raises SettingsChanged, carrying the settings together with their descriptors.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public interface IReportKlondikeSettings
    {
        event EventHandler<KlondikeSettingsChangedEventArgs> SettingsChanged;
    }
}
