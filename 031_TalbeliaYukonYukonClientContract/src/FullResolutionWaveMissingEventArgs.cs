/*
 * Event arguments that report, by its raw nugget id, which full-resolution wave is missing.
 */
#region using

using System;

#endregion

namespace Talbelia.Yukon.YukonClient.Contracts
{
    public class FullResolutionWaveMissingEventArgs : EventArgs
    {
        private readonly int _nuggetRawId;

        public int NuggetRawId
        {
            get { return _nuggetRawId; }
        }

        public FullResolutionWaveMissingEventArgs(int nuggetRawId)
        {
            _nuggetRawId = nuggetRawId;
        }

        /// <summary>
        /// The empty instance carries -1 as its NuggetRawId, so it is a fixed marker value rather
        /// than a real id.
        /// </summary>
        public static FullResolutionWaveMissingEventArgs CreateEmpty()
        {
            return new FullResolutionWaveMissingEventArgs(-1);
        }
    }
}
