Imports System.Windows.Controls

Partial Public Class DevModeBanner
    Inherits UserControl
End Class
