/*
 * Event arguments that wrap a YukonDataDictionary of results; the constructor stores the given
 * reference without checking for null.
 */
#region using

using System;

#endregion

namespace Talbelia.Yukon.YukonClient.Contracts
{
    public class YukonDataEventArgs : EventArgs
    {
        private YukonDataDictionary _results;

        public YukonDataDictionary Results
        {
            get { return _results; }
        }

        public YukonDataEventArgs(YukonDataDictionary results)
        {
            _results = results;
        }
    }
}
