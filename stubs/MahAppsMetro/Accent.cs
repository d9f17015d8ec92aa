// Stand-in for MahApps.Metro.Accent: a named accent colour and the resources it brings
// (AccentColor, AccentColorBrush, IdealForegroundColorBrush, WindowTitleColorBrush).
using System.Windows;
using System.Windows.Media;

namespace MahApps.Metro
{
    public class Accent
    {
        public Accent(string name, Color color)
        {
            Name = name;
            Resources = new ResourceDictionary();
            Resources.Add("AccentColor", color);
            Resources.Add("AccentColorBrush", new SolidColorBrush(color));
            Resources.Add("IdealForegroundColorBrush", new SolidColorBrush(Colors.White));
            Resources.Add("WindowTitleColorBrush", new SolidColorBrush(color));
        }

        public string Name { get; private set; }

        public ResourceDictionary Resources { get; private set; }
    }
}
