Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports Talbelia.AccuGold.UI.Converters

Partial Public Class KlondikeControl

End Class

Partial Public Class KlondikeManualRecordingControl

End Class

Partial Public Class DevModeBanner

End Class
