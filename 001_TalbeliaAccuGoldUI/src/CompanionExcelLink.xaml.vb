Imports System.Windows.Controls
Imports Talbelia.AccuGold.UI.Controls

Public Class CompanionExcelLink
    Inherits UserControl

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
