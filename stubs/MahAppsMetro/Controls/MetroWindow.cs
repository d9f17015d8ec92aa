// Stand-in for MahApps.Metro.Controls.MetroWindow: a plain WPF Window with the dependency
// properties the UI's XAML sets. Its template (Themes/Generic.xaml) draws a title bar holding the
// title, the icon and the left/right window commands, below the system caption.
using System.Windows;
using System.Windows.Media;

namespace MahApps.Metro.Controls
{
    /// <summary>
    /// MahApps draws its own chrome in place of the system caption and border, while this window
    /// keeps the standard frame unless UseNoneWindowStyle is set.
    /// </summary>
    public class MetroWindow : Window
    {
        public static readonly DependencyProperty ShowTitleBarProperty = Register("ShowTitleBar", typeof(bool), true);
        public static readonly DependencyProperty ShowIconOnTitleBarProperty = Register("ShowIconOnTitleBar", typeof(bool), true);
        public static readonly DependencyProperty ShowMinButtonProperty = Register("ShowMinButton", typeof(bool), true);
        public static readonly DependencyProperty ShowMaxRestoreButtonProperty = Register("ShowMaxRestoreButton", typeof(bool), true);
        public static readonly DependencyProperty ShowCloseButtonProperty = Register("ShowCloseButton", typeof(bool), true);
        public static readonly DependencyProperty IsCloseButtonEnabledProperty = Register("IsCloseButtonEnabled", typeof(bool), true);
        public static readonly DependencyProperty HideMaxRestoreButtonProperty = Register("HideMaxRestoreButton", typeof(bool), false);
        public static readonly DependencyProperty HideMinimizeButtonProperty = Register("HideMinimizeButton", typeof(bool), false);
        /// <summary>
        /// ShowTopMostWhenFirstShown and WindowTransitionsEnabled are only stored here: MahApps
        /// brings the window topmost when it is first shown and plays an entrance transition, and
        /// this class's code does neither.
        /// </summary>
        public static readonly DependencyProperty ShowTopMostWhenFirstShownProperty = Register("ShowTopMostWhenFirstShown", typeof(bool), false);
        public static readonly DependencyProperty WindowTransitionsEnabledProperty = Register("WindowTransitionsEnabled", typeof(bool), true);
        public static readonly DependencyProperty WindowTitleBrushProperty = Register("WindowTitleBrush", typeof(Brush), null);
        public static readonly DependencyProperty NonActiveWindowTitleBrushProperty = Register("NonActiveWindowTitleBrush", typeof(Brush), null);
        public static readonly DependencyProperty NoneWindowStyleBorderBrushProperty = Register("NoneWindowStyleBorderBrush", typeof(Brush), null);
        public static readonly DependencyProperty PopupSelectedBrushProperty = Register("PopupSelectedBrush", typeof(Brush), null);
        public static readonly DependencyProperty PopupAnimationProperty = Register("PopupAnimation", typeof(AnimationVariant), AnimationVariant.None);
        public static readonly DependencyProperty FlyoutAnimationProperty = Register("FlyoutAnimation", typeof(AnimationVariant), AnimationVariant.None);
        public static readonly DependencyProperty LeftWindowCommandsProperty = Register("LeftWindowCommands", typeof(WindowCommands), null);
        public static readonly DependencyProperty RightWindowCommandsProperty = Register("RightWindowCommands", typeof(WindowCommands), null);

        /// <summary>With no window style the system caption goes too (WindowStyle None); the template hides its own title bar.</summary>
        public static readonly DependencyProperty UseNoneWindowStyleProperty = DependencyProperty.Register(
            "UseNoneWindowStyle", typeof(bool), typeof(MetroWindow),
            new PropertyMetadata(false, (d, e) => ((Window)d).WindowStyle = (bool)e.NewValue ? WindowStyle.None : WindowStyle.SingleBorderWindow));

        static MetroWindow()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(MetroWindow), new FrameworkPropertyMetadata(typeof(MetroWindow)));
        }

        private static DependencyProperty Register(string name, System.Type type, object defaultValue)
        {
            return DependencyProperty.Register(name, type, typeof(MetroWindow), new PropertyMetadata(defaultValue));
        }

        public bool ShowTitleBar { get { return (bool)GetValue(ShowTitleBarProperty); } set { SetValue(ShowTitleBarProperty, value); } }
        public bool ShowIconOnTitleBar { get { return (bool)GetValue(ShowIconOnTitleBarProperty); } set { SetValue(ShowIconOnTitleBarProperty, value); } }
        public bool ShowMinButton { get { return (bool)GetValue(ShowMinButtonProperty); } set { SetValue(ShowMinButtonProperty, value); } }
        public bool ShowMaxRestoreButton { get { return (bool)GetValue(ShowMaxRestoreButtonProperty); } set { SetValue(ShowMaxRestoreButtonProperty, value); } }
        public bool ShowCloseButton { get { return (bool)GetValue(ShowCloseButtonProperty); } set { SetValue(ShowCloseButtonProperty, value); } }
        public bool IsCloseButtonEnabled { get { return (bool)GetValue(IsCloseButtonEnabledProperty); } set { SetValue(IsCloseButtonEnabledProperty, value); } }
        public bool HideMaxRestoreButton { get { return (bool)GetValue(HideMaxRestoreButtonProperty); } set { SetValue(HideMaxRestoreButtonProperty, value); } }
        public bool HideMinimizeButton { get { return (bool)GetValue(HideMinimizeButtonProperty); } set { SetValue(HideMinimizeButtonProperty, value); } }
        public bool ShowTopMostWhenFirstShown { get { return (bool)GetValue(ShowTopMostWhenFirstShownProperty); } set { SetValue(ShowTopMostWhenFirstShownProperty, value); } }
        public bool WindowTransitionsEnabled { get { return (bool)GetValue(WindowTransitionsEnabledProperty); } set { SetValue(WindowTransitionsEnabledProperty, value); } }
        public bool UseNoneWindowStyle { get { return (bool)GetValue(UseNoneWindowStyleProperty); } set { SetValue(UseNoneWindowStyleProperty, value); } }
        public Brush WindowTitleBrush { get { return (Brush)GetValue(WindowTitleBrushProperty); } set { SetValue(WindowTitleBrushProperty, value); } }
        public Brush NonActiveWindowTitleBrush { get { return (Brush)GetValue(NonActiveWindowTitleBrushProperty); } set { SetValue(NonActiveWindowTitleBrushProperty, value); } }
        public Brush NoneWindowStyleBorderBrush { get { return (Brush)GetValue(NoneWindowStyleBorderBrushProperty); } set { SetValue(NoneWindowStyleBorderBrushProperty, value); } }
        public Brush PopupSelectedBrush { get { return (Brush)GetValue(PopupSelectedBrushProperty); } set { SetValue(PopupSelectedBrushProperty, value); } }
        public AnimationVariant PopupAnimation { get { return (AnimationVariant)GetValue(PopupAnimationProperty); } set { SetValue(PopupAnimationProperty, value); } }
        public AnimationVariant FlyoutAnimation { get { return (AnimationVariant)GetValue(FlyoutAnimationProperty); } set { SetValue(FlyoutAnimationProperty, value); } }
        public WindowCommands LeftWindowCommands { get { return (WindowCommands)GetValue(LeftWindowCommandsProperty); } set { SetValue(LeftWindowCommandsProperty, value); } }
        public WindowCommands RightWindowCommands { get { return (WindowCommands)GetValue(RightWindowCommandsProperty); } set { SetValue(RightWindowCommandsProperty, value); } }
    }
}
