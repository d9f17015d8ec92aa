// Stand-in for the MahApps.Metro animation choice the UI's MainWindow names (x:Static AnimationVariant.SlideLeft).
namespace MahApps.Metro.Controls
{
    public enum AnimationVariant
    {
        None,
        SlideLeft
    }
}
