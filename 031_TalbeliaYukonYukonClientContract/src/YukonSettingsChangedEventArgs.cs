/*
 * Event arguments that carry the current settings together with their descriptors, each as a
 * YukonDataDictionary. The constructor stores both references as given, so either may be null.
 */
#region using

using System;

#endregion

namespace Talbelia.Yukon.YukonClient.Contracts
{
    public class YukonSettingsChangedEventArgs : EventArgs
    {
        private readonly YukonDataDictionary _settings;
        private readonly YukonDataDictionary _descriptors;

        public YukonDataDictionary Settings
        {
            get { return _settings; }
        }

        public YukonDataDictionary Descriptors
        {
            get { return _descriptors; }
        }

        public YukonSettingsChangedEventArgs(YukonDataDictionary settings, YukonDataDictionary descriptors)
        {
            _settings = settings;
            _descriptors = descriptors;
        }

        /// <summary>
        /// Builds new empty dictionaries on every call, so handlers can read Settings and
        /// Descriptors without null checks.
        /// </summary>
        public static YukonSettingsChangedEventArgs Empty()
        {
            return new YukonSettingsChangedEventArgs(new YukonDataDictionary(), new YukonDataDictionary());
        }
    }
}
