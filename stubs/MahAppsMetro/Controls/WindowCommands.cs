// Stand-in for MahApps.Metro.Controls.WindowCommands: the items (buttons, labels) a MetroWindow
// shows in its title bar, laid out in a row.
using System.Windows;
using System.Windows.Controls;

namespace MahApps.Metro.Controls
{
    public class WindowCommands : ItemsControl
    {
        public static readonly DependencyProperty ShowSeparatorsProperty = DependencyProperty.Register(
            "ShowSeparators", typeof(bool), typeof(WindowCommands), new PropertyMetadata(true));

        static WindowCommands()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(WindowCommands), new FrameworkPropertyMetadata(typeof(WindowCommands)));
        }

        public bool ShowSeparators { get { return (bool)GetValue(ShowSeparatorsProperty); } set { SetValue(ShowSeparatorsProperty, value); } }
    }
}
