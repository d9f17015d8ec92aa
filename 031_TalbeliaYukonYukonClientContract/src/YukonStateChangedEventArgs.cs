/*
 * Event arguments that carry the new Yukon state; it is set once in the constructor and cannot
 * change afterwards.
 */
#region using

using System;

#endregion

namespace Talbelia.Yukon.YukonClient.Contracts
{
    // ReSharper disable once ClassNeverInstantiated.Global
    public class YukonStateChangedEventArgs : EventArgs
    {
        private readonly YukonStateBase _state;
        public YukonStateBase State
        {
            get { return _state; }
        }

        public YukonStateChangedEventArgs(YukonStateBase state)
        {
            _state = state;
        }
    }
}
