' Loads the dialog's XAML in the constructor; the Cancel click handler closes the window.
Imports Talbelia.AccuGold.UI.Controls
Imports System.Windows

Public Class TouchLibraryUpdateDialog
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub
End Class
