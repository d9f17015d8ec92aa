Imports Talbelia.AccuGold.UI.Controls

Partial Public Class ManualSettingsView
    Inherits TrackingUserControl

End Class
