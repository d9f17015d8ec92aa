Imports System.Windows.Controls

Partial Public Class KlondikeManualRecordingControl
    Inherits UserControl

End Class
