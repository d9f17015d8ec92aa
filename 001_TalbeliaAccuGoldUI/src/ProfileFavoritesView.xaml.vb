Imports Talbelia.AccuGold.UI.Controls

Partial Public Class ProfileFavoritesView
    Inherits TrackingUserControl

End Class
