// Stand-in for MahApps.Metro.ThemeManager: the calls the UI makes (GetAccent, ChangeAppStyle on a
// window, DetectAppStyle). An accent or theme is a ResourceDictionary merged into the window's
// resources; changing the style swaps the merged dictionaries.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Media;

namespace MahApps.Metro
{
    public static class ThemeManager
    {
        private static readonly List<Accent> _accents = new List<Accent>
        {
            new Accent("Blue", Color.FromArgb(0xCC, 0x11, 0x9E, 0xDA)),
            new Accent("Orange", Color.FromArgb(0xCC, 0xFA, 0x68, 0x00))
        };

        private static readonly List<AppTheme> _appThemes = new List<AppTheme>
        {
            new AppTheme("BaseLight", Colors.White, Colors.Black),
            new AppTheme("BaseDark", Colors.Black, Colors.White)
        };

        /// <summary>The accent of that name (the same instance on every call), or null.</summary>
        public static Accent GetAccent(string accentName)
        {
            return _accents.FirstOrDefault(a => string.Equals(a.Name, accentName, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>Replaces the accent and theme merged into the window's resources.</summary>
        public static void ChangeAppStyle(Window window, Accent newAccent, AppTheme newTheme)
        {
            var merged = window.Resources.MergedDictionaries;
            foreach (var old in merged.Where(IsStyleDictionary).ToList())
            {
                merged.Remove(old);
            }
            merged.Add(newAccent.Resources);
            merged.Add(newTheme.Resources);
        }

        /// <summary>
        /// The theme and accent merged into the application's resources. Where none is merged, the
        /// application shows plain WPF's light look: BaseLight and the first accent.
        /// </summary>
        public static Tuple<AppTheme, Accent> DetectAppStyle()
        {
            var merged = Application.Current == null
                ? new List<ResourceDictionary>()
                : Application.Current.Resources.MergedDictionaries.ToList();
            var theme = _appThemes.LastOrDefault(t => merged.Contains(t.Resources)) ?? _appThemes[0];
            var accent = _accents.LastOrDefault(a => merged.Contains(a.Resources)) ?? _accents[0];
            return Tuple.Create(theme, accent);
        }

        private static bool IsStyleDictionary(ResourceDictionary dictionary)
        {
            return _accents.Any(a => a.Resources == dictionary) || _appThemes.Any(t => t.Resources == dictionary);
        }
    }
}
