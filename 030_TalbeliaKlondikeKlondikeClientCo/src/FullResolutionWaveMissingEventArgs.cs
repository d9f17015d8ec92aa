/*
 * Event data that holds the NuggetRawId for which a full resolution wave was reported missing.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public class FullResolutionWaveMissingEventArgs : EventArgs
    {
        private int _nuggetRawId;

        // ReSharper disable once InconsistentNaming
        public int NuggetRawId => _nuggetRawId;

        public FullResolutionWaveMissingEventArgs(int nuggetRawId)
        {
            _nuggetRawId = nuggetRawId;
        }

        public static FullResolutionWaveMissingEventArgs CreateEmpty()
        {
            // Uses -1 to mark args built empty. Nothing stops a constructed instance from also
            // carrying -1.
            return new FullResolutionWaveMissingEventArgs(-1);
        }
    }
}
