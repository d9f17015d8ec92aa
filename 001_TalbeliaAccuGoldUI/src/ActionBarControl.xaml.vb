Imports System.Windows.Controls

Partial Public Class ActionBarControl
    Inherits UserControl
End Class
