' Code-behind for a flyout that adds nothing to its TrackingMetroFlyout base class.
Imports System.Windows.Controls
Imports Obdedex.BuildingBlocks.Tracking
Imports Talbelia.AccuGold.UI.Controls

<CLSCompliant(False)> _
Public Class ListProfileMenuFlyout
 Inherits TrackingMetroFlyout


End Class
