// Stand-in for MahApps.Metro.Controls.MetroTabControl and MetroTabItem: plain WPF TabControl and TabItem
// (the default template keeps its "HeaderPanel" part, which the activation wizard looks up).
using System.Windows.Controls;

namespace MahApps.Metro.Controls
{
    public class MetroTabControl : TabControl
    {
    }

    public class MetroTabItem : TabItem
    {
    }
}
