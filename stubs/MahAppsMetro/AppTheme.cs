// Stand-in for MahApps.Metro.AppTheme: a named base theme (light or dark) and its two base brushes.
using System.Windows;
using System.Windows.Media;

namespace MahApps.Metro
{
    public class AppTheme
    {
        public AppTheme(string name, Color white, Color black)
        {
            Name = name;
            Resources = new ResourceDictionary();
            Resources.Add("WhiteBrush", new SolidColorBrush(white));
            Resources.Add("BlackBrush", new SolidColorBrush(black));
        }

        public string Name { get; private set; }

        public ResourceDictionary Resources { get; private set; }
    }
}
