Imports MahApps.Metro.Controls
Imports Talbelia.AccuGold.UI.Controls

<CLSCompliant(False)>
Partial Public Class StartMenuFlyout
    Inherits TrackingMetroFlyout

End Class
