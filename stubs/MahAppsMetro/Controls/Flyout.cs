// Stand-in for MahApps.Metro.Controls.Flyout: a HeaderedContentControl shown while IsOpen is true
// and collapsed otherwise. Closing raises ClosingFinished (there is no closing animation here).
// The template (Themes/Generic.xaml) shows a header row with a close button above the content.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;

namespace MahApps.Metro.Controls
{
    public enum Position
    {
        Left,
        Right,
        Top,
        Bottom
    }

    public enum FlyoutTheme
    {
        Adapt,
        Inverse,
        Dark,
        Light,
        Accent
    }

    [TemplatePart(Name = "PART_CloseButton", Type = typeof(ButtonBase))]
    public class Flyout : HeaderedContentControl
    {
        public static readonly DependencyProperty IsOpenProperty = DependencyProperty.Register(
            "IsOpen", typeof(bool), typeof(Flyout),
            new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnIsOpenChanged));
        /// <summary>
        /// This class's code never reads Position or Theme, while MahApps docks the flyout to the
        /// chosen edge, slides it in from there and colours it by the chosen theme.
        /// </summary>
        public static readonly DependencyProperty PositionProperty = DependencyProperty.Register(
            "Position", typeof(Position), typeof(Flyout), new PropertyMetadata(Position.Left));
        public static readonly DependencyProperty ThemeProperty = DependencyProperty.Register(
            "Theme", typeof(FlyoutTheme), typeof(Flyout), new PropertyMetadata(FlyoutTheme.Dark));
        public static readonly DependencyProperty HeaderBackgroundProperty = DependencyProperty.Register(
            "HeaderBackground", typeof(Brush), typeof(Flyout), new PropertyMetadata(null));
        public static readonly DependencyProperty PanelBackgroundProperty = DependencyProperty.Register(
            "PanelBackground", typeof(Brush), typeof(Flyout), new PropertyMetadata(null));
        public static readonly DependencyProperty CloseButtonVisibilityProperty = DependencyProperty.Register(
            "CloseButtonVisibility", typeof(Visibility), typeof(Flyout), new PropertyMetadata(Visibility.Visible));

        public static readonly RoutedEvent ClosingFinishedEvent = EventManager.RegisterRoutedEvent(
            "ClosingFinished", RoutingStrategy.Bubble, typeof(RoutedEventHandler), typeof(Flyout));

        private ButtonBase _closeButton;

        static Flyout()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(Flyout), new FrameworkPropertyMetadata(typeof(Flyout)));
        }

        public Flyout()
        {
            Visibility = Visibility.Collapsed;
        }

        public event RoutedEventHandler ClosingFinished
        {
            add { AddHandler(ClosingFinishedEvent, value); }
            remove { RemoveHandler(ClosingFinishedEvent, value); }
        }

        public bool IsOpen { get { return (bool)GetValue(IsOpenProperty); } set { SetValue(IsOpenProperty, value); } }
        public Position Position { get { return (Position)GetValue(PositionProperty); } set { SetValue(PositionProperty, value); } }
        public FlyoutTheme Theme { get { return (FlyoutTheme)GetValue(ThemeProperty); } set { SetValue(ThemeProperty, value); } }
        public Brush HeaderBackground { get { return (Brush)GetValue(HeaderBackgroundProperty); } set { SetValue(HeaderBackgroundProperty, value); } }
        public Brush PanelBackground { get { return (Brush)GetValue(PanelBackgroundProperty); } set { SetValue(PanelBackgroundProperty, value); } }
        public Visibility CloseButtonVisibility { get { return (Visibility)GetValue(CloseButtonVisibilityProperty); } set { SetValue(CloseButtonVisibilityProperty, value); } }

        public override void OnApplyTemplate()
        {
            if (_closeButton != null)
            {
                _closeButton.Click -= CloseButtonClick;
            }
            base.OnApplyTemplate();
            _closeButton = GetTemplateChild("PART_CloseButton") as ButtonBase;
            if (_closeButton != null)
            {
                _closeButton.Click += CloseButtonClick;
            }
        }

        private void CloseButtonClick(object sender, RoutedEventArgs e)
        {
            IsOpen = false;
        }

        private static void OnIsOpenChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var flyout = (Flyout)d;
            if ((bool)e.NewValue)
            {
                flyout.Visibility = Visibility.Visible;
            }
            else
            {
                flyout.Visibility = Visibility.Collapsed;
                flyout.RaiseEvent(new RoutedEventArgs(ClosingFinishedEvent, flyout));
            }
        }
    }
}
