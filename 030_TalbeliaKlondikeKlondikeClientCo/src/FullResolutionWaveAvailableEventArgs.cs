/*
 * Event data that wraps the dictionary of a full resolution wave, read through FullResWaveData.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public class FullResolutionWaveAvailableEventArgs : EventArgs
    {
        private KlondikeDataDictionary _fullResWaveData;

        public KlondikeDataDictionary FullResWaveData => _fullResWaveData;

        public FullResolutionWaveAvailableEventArgs(KlondikeDataDictionary fullResWaveData)
        {
            _fullResWaveData = fullResWaveData;
        }

        /// <summary>
        /// Each call allocates a new empty dictionary rather than passing null, so handlers can
        /// enumerate FullResWaveData without a null check.
        /// </summary>
        public static FullResolutionWaveAvailableEventArgs CreateEmpty()
        {
            return new FullResolutionWaveAvailableEventArgs(new KlondikeDataDictionary());
        }
    }
}
