Imports System.Windows

''' <summary>
''' Interaction logic for BusyMessageControl.xaml
''' </summary>
Partial Public Class BusyMessageControl
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Loads the XAML, so BusyIndicator stays Nothing until this call runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
