' Lets the dashboard dialog be moved by holding the left mouse button anywhere on it.
Imports System.Windows.Input
Imports Talbelia.AccuGold.UI.Controls

Public Class DeviceDashboardDialog

    Private Sub DeviceDashboardDialog_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton = MouseButtonState.Pressed Then
            Me.DragMove()
        End If
    End Sub
End Class
