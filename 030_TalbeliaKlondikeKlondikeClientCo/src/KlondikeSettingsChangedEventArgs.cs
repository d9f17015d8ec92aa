/*
 * Event data that pairs a settings dictionary with a descriptors dictionary. Both are fixed at
 * construction through readonly fields, with null not rejected.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public class KlondikeSettingsChangedEventArgs : EventArgs
    {
        private readonly KlondikeDataDictionary _settings;
        private readonly KlondikeDataDictionary _descriptors;

        public KlondikeDataDictionary Settings => _settings;

        public KlondikeDataDictionary Descriptors => _descriptors;

        public KlondikeSettingsChangedEventArgs(KlondikeDataDictionary settings, KlondikeDataDictionary descriptors)
        {
            _settings = settings;
            _descriptors = descriptors;
        }

        /// <summary>
        /// Each call builds two new empty dictionaries, so callers never receive null and no two
        /// events share an instance.
        /// </summary>
        public static KlondikeSettingsChangedEventArgs Empty()
        {
            return new KlondikeSettingsChangedEventArgs(new KlondikeDataDictionary(), new KlondikeDataDictionary());
        }
    }
}
