' Code-behind for a flyout derived from TrackingMetroFlyout; its constructor loads the XAML
' markup.
Imports Talbelia.AccuGold.UI.Controls

<CLSCompliant(False)>
Partial Public Class MainMenuFlyout
    Inherits TrackingMetroFlyout

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
