Imports System.Windows.Controls

''' <summary>
''' Declares no members of its own, so its behavior comes only from what it inherits from
''' UserControl.
''' </summary>
Public Class MenuBarControl
    Inherits UserControl
End Class
