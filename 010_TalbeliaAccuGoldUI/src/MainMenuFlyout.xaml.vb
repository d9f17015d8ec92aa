Imports Obdedex.LogWrapper
Imports Talbelia.AccuGold.ViewModel

<CLSCompliant(False)>
Partial Public Class MainMenuFlyout
	Inherits Talbelia.AccuGold.UI.Controls.TrackingMetroFlyout

End Class
