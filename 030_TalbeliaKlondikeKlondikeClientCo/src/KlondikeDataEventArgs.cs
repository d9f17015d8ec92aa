/*
 * Event data shared by the measurement, battery, sleep time and trigger mode events. It exposes
 * one KlondikeDataDictionary as Results, with null not rejected.
 */
using System;

namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    public class KlondikeDataEventArgs : EventArgs
    {
        private KlondikeDataDictionary _results;

        public KlondikeDataDictionary Results => _results;

        public KlondikeDataEventArgs(KlondikeDataDictionary results)
        {
            _results = results;
        }
    }
}
