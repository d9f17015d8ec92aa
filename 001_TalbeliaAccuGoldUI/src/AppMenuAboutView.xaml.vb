' Code-behind for a view derived from TrackingUserControl; its constructor loads the XAML markup.
Imports Talbelia.AccuGold.UI.Controls

Partial Public Class AppMenuAboutView
    Inherits TrackingUserControl

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
