Imports MahApps.Metro
Imports MahApps.Metro.Controls

''' <summary>
''' Base type, the MahApps Flyout, comes from the XAML root; keep x:Class matched.
''' </summary>
<System.CLSCompliant(False)> _
Public Class WelcomeScreenFlyout

End Class
