Imports System.Windows.Controls

Partial Public Class KlondikeControl
    Inherits UserControl

End Class
