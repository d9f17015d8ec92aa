Imports Talbelia.AccuGold.Business
Imports Talbelia.AccuGold.UI.Controls
Imports Talbelia.Globalization

''' <summary>
''' Marked non-CLS-compliant; renaming requires updating x:Class in SettingsMenuFlyout.xaml to
''' match.
''' </summary>
<System.CLSCompliant(False)> _
Public Class SettingsMenuFlyout

End Class
