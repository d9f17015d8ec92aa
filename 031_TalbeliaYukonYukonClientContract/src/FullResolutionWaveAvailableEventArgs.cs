/*
 * Event arguments that hand a full-resolution wave to handlers as a YukonDataDictionary.
 */
#region using

using System;

#endregion

namespace Talbelia.Yukon.YukonClient.Contracts
{
    public class FullResolutionWaveAvailableEventArgs : EventArgs
    {
        private YukonDataDictionary _fullResWaveData;

        public YukonDataDictionary FullResWaveData
        {
            get { return _fullResWaveData; }
        }

        public FullResolutionWaveAvailableEventArgs(YukonDataDictionary fullResWaveData)
        {
            _fullResWaveData = fullResWaveData;
        }

        /// <summary>
        /// Builds a new empty dictionary on each call, so handlers get a non-null FullResWaveData
        /// and empty instances share nothing.
        /// </summary>
        public static FullResolutionWaveAvailableEventArgs CreateEmpty()
        {
            return new FullResolutionWaveAvailableEventArgs(new YukonDataDictionary());
        }
    }
}
