Imports MahApps.Metro
Imports MahApps.Metro.Controls
Imports Talbelia.AccuGold.cControls
Imports Talbelia.Globalization


''' <summary>
''' Name and namespace must match x:Class in the XAML, which supplies the base type.
''' </summary>
<System.CLSCompliant(False)> _
Public Class ProfileMenuFlyout

End Class
